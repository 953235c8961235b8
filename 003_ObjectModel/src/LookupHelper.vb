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
        ' Only two codes are named, so every other value, positive or negative (for example 1 or
        ' -2), drops to the Case Else.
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
        ' The cases are not in numeric order, but Select Case matches by value, so order has no
        ' effect. The named codes cover 0 through 12 with no gaps, so only values outside that
        ' range reach the fallback.
        Select Case rptObjectType
            Case 12
                Return "Field Heading"
            Case 1
                Return "Field"
            Case 9
                Return "Blob Field"
            Case 7
                ' Code 7 is the chart object kind. getChartType and getChartStyleType describe a
                ' chart further from their own separate code sets.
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
                ' Code 5 marks a subreport object. Its name comes only from this table and is not
                ' tied to any section lookup here.
                Return "Subreport"
            Case 11
                Return "Olap Grid"
            Case 10
                Return "Map"
            Case Else
                Return "Undefined"
        End Select
    End Function

    ''' <summary>
    ''' The export-sections option has three contiguous codes, 0 to 2. getExportSectionsOption(3),
    ''' or any negative value, returns the shared export fallback.
    ''' </summary>
    Public Shared Function getExportSectionsOption(ByVal exportSectionsOption As Integer) As String
        Select Case exportSectionsOption
            ' Code 2, the highest, is the option that leaves a section out. Code 0 exports
            ' normally and code 1 exports it isolated.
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

    ''' <summary>
    ''' Every code from 0 to 25 has a name except 19, and so do 100, 101 and 255. A 19 therefore
    ''' reads "Unknown" just like an out-of-range value. Both getSpecialFieldType(Integer) and the
    ''' names getSpecialFieldDataType returns depend on this table.
    ''' </summary>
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
            ' Date (9), DateTime (15) and Time (10) are three separate codes, so a date-with-time
            ' value does not read as "Date".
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
            ' Integer widths come in signed/unsigned pairs: 0/1 for 8 bit, 2/3 for 16, 4/5 for 32
            ' and 17/18 for 64. The 64-bit pair therefore sits apart from the smaller ones.
            ' getFieldType(5) gives "Int [32 bit unsigned]".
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
                ' Code 6 gives "Number", the same text getSpecialFieldDataType returns for numeric
                ' special fields. getSpecialFieldType(6) therefore yields "Special Field
                ' (Number)".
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
                ' "String" for code 11 matches the text getSpecialFieldDataType returns for
                ' text-valued special fields such as ReportTitle.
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

    ''' <summary>
    ''' Codes 0 through 11 are all named, from Daily at 0 to Am/Pm at 11, so only values outside
    ''' that range reach "Unknown". The codes up to 7 run from shorter to longer calendar periods,
    ''' and codes 8 to 11 are the time-of-day units.
    ''' </summary>
    Public Shared Function getDateCondition(ByVal dateCondition As Integer) As String
        Select Case dateCondition
            Case 11
                Return "Am/Pm"
            Case 7
                ' Annually is 7, the longest period. getDateCondition(5) returns "Quarterly" and
                ' getDateCondition(6) returns "Semiannually".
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
        ' The named codes pair up. 0 and 1 are the plain orders, 4 and 5 are Top N and Bottom N,
        ' and 6 and 7 are their percentage forms, so getSortDirection(6) returns "Top N %".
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
        ' getSectionName passes a section's Kind here and builds the section name on the result,
        ' so the text chosen for each code appears in every section name. For example, kind 5
        ' gives "Group Footer", which becomes "Group Footer #2" when groupNum is 2.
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
            ' Code 255 lies far outside the 0 to 8 run of area codes but has its own name, so it
            ' does not fall to "Unknown".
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
        ' Only three codes are named here, and the cases are not in code order. Select Case
        ' matches by value, so reordering them changes no result.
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

    ''' <summary>
    ''' Codes 1 to 7 are named. getConnectionInfoKind(3) returns the single text "DC5, DCT, or CIV",
    ''' which names three source kinds at once, so the result alone does not say which of them it
    ''' was.
    ''' </summary>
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

    ''' <summary>
    ''' Codes 0 to 9 are all named. Codes 1 to 3 are the outer joins and 4 to 8 the comparison
    ''' operators, so getJoinType(6) returns "Greater Than or Equal".
    ''' </summary>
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
                ' Code 9 is the last named join. Any value from 10 up falls to "Unknown".
                Return "Advance"
            Case Else
                Return "Unknown"
        End Select

    End Function

    ''' <summary>
    ''' Zero is "Default" and codes 1 to 5 are the explicit alignments. A value just past the list,
    ''' such as 6, returns "Unknown" rather than "Default".
    ''' </summary>
    Public Shared Function getAlignmentType(ByVal alignment As Integer) As String
        Select Case alignment
            Case 0
                Return "Default"
            Case 1
                Return "Left"
            Case 2
                Return "Center"
            Case 3
                Return "Right"
            Case 4
                Return "Justified"
            Case 5
                Return "Decimal"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Only 0 and 1 are named, so this behaves like a two-way flag. Any other value, including -1,
    ''' gives "Unknown".
    ''' </summary>
    Public Shared Function getAMPMFormat(ByVal ampmFormat As Integer) As String
        Select Case ampmFormat
            Case 0
                Return "AM/PM Before"
            Case 1
                Return "AM/PM After"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Numbering starts at 1, not 0, so a zero calendar code returns "Unknown". Codes 1 to 12 are
    ''' contiguous and all named.
    ''' </summary>
    Public Shared Function getCalendarType(ByVal calendarType As Integer) As String
        Select Case calendarType
            Case 1
                Return "Gregorian"
            Case 2
                Return "Gregorian US English"
            Case 3
                Return "Japanese"
            Case 4
                Return "Taiwanese"
            Case 5
                Return "Korean"
            Case 6
                Return "Hijri"
            Case 7
                Return "Thai"
            Case 8
                Return "Hebrew"
            Case 9
                Return "Gregorian Middle East French"
            Case 10
                Return "Gregorian Arabic"
            Case 11
                Return "Gregorian Transliterated English"
            Case 12
                Return "Gregorian Transliterated French"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 0 to 15 are contiguous and all named. getChartStyleType(7) returns "XY Scatter" and 16
    ''' or above returns "Unknown".
    ''' </summary>
    Public Shared Function getChartStyleType(ByVal chartStyleType As Integer) As String
        Select Case chartStyleType
            Case 0
                Return "Bar"
            Case 1
                Return "Line"
            Case 2
                Return "Area"
            Case 3
                Return "Pie"
            Case 4
                Return "Doughnut"
            Case 5
                Return "3D Riser"
            Case 6
                Return "3D Surface"
            Case 7
                Return "XY Scatter"
            Case 8
                Return "Radar"
            Case 9
                Return "Bubble"
            Case 10
                Return "Stock"
            Case 11
                Return "Numeric Axis"
            Case 12
                Return "Gauge"
            Case 13
                Return "Gantt"
            Case 14
                Return "Funnel"
            Case 15
                Return "Histogram"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' This table is separate from getChartStyleType. The same code 1 gives "Detail" here but
    ''' "Line" there, so the caller must pick the lookup that matches the property it read.
    ''' </summary>
    Public Shared Function getChartType(ByVal chartType As Integer) As String
        Select Case chartType
            Case 0
                Return "Group"
            Case 1
                Return "Detail"
            Case 2
                Return "Cross-Tab"
            Case 3
                Return "OLAP"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' The four codes form a grid. 0 and 1 lead with the currency and 2 and 3 trail it, while even
    ''' codes keep the symbol inside the negative sign and odd codes put it outside.
    ''' </summary>
    Public Shared Function getCurrencyPositionFormat(ByVal currencyPosition As Integer) As String
        Select Case currencyPosition
            Case 0
                Return "Leading Currency Inside Negative"
            Case 1
                Return "Leading Currency Outside Negative"
            Case 2
                Return "Trailing Currency Inside Negative"
            Case 3
                Return "Trailing Currency Outside Negative"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 0 to 2 are named. Zero means no symbol is shown at all, not an unset value.
    ''' </summary>
    Public Shared Function getCurrencySymbolFormat(ByVal currencySymbolFormat As Integer) As String
        Select Case currencySymbolFormat
            Case 0
                Return "No Symbol"
            Case 1
                Return "Fixed Symbol"
            Case 2
                Return "Floating Symbol"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Each name lists the date parts in display order. getDateOrder(2) returns "Month Day Year".
    ''' </summary>
    Public Shared Function getDateOrder(ByVal dateOrder As Integer) As String
        Select Case dateOrder
            Case 0
                Return "Year Month Day"
            Case 1
                Return "Day Month Year"
            Case 2
                Return "Month Day Year"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 2 and 3 show only one part, so "Date Only" and "Time Only" are not orderings. Only
    ''' codes 0 and 1 put the two parts in order.
    ''' </summary>
    Public Shared Function getDateTimeOrder(ByVal dateTimeOrder As Integer) As String
        Select Case dateTimeOrder
            Case 0
                Return "Date Then Time"
            Case 1
                Return "Time Then Date"
            Case 2
                Return "Date Only"
            Case 3
                Return "Time Only"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Zero gives a day without padding and 1 with a leading zero. Code 2 hides the day entirely.
    ''' </summary>
    Public Shared Function getDayFormat(ByVal dayFormat As Integer) As String
        Select Case dayFormat
            Case 0
                Return "Numeric Day"
            Case 1
                Return "Leading Zero Numeric Day"
            Case 2
                Return "No Day"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Two codes only: 0 puts the weekday before the date and 1 after it.
    ''' </summary>
    Public Shared Function getDayOfWeekPosition(ByVal dayOfWeekPosition As Integer) As String
        Select Case dayOfWeekPosition
            Case 0
                Return "Leading Day of Week"
            Case 1
                Return "Trailing Day of Week"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' The same three-slot layout recurs in several lookups below: 0 short, 1 long, 2 none.
    ''' getEraType and getYearFormat follow it exactly.
    ''' </summary>
    Public Shared Function getDayOfWeekType(ByVal dayOfWeekType As Integer) As String
        Select Case dayOfWeekType
            Case 0
                Return "Short Day of Week"
            Case 1
                Return "Long Day of Week"
            Case 2
                Return "No Day of Week"
            Case Else
                Return "Unknown"
        End Select
    End Function

    Public Shared Function getEraType(ByVal eraType As Integer) As String
        Select Case eraType
            Case 0
                Return "Short Era"
            Case 1
                Return "Long Era"
            Case 2
                Return "No Era"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Month has five codes, where day and year have fewer. 0 and 1 are numeric without and with
    ''' padding, 2 and 3 short and long names, and 4 hides the month.
    ''' </summary>
    Public Shared Function getMonthFormat(ByVal monthFormat As Integer) As String
        Select Case monthFormat
            Case 0
                Return "Numeric Month"
            Case 1
                Return "Leading Zero Numeric Month"
            Case 2
                Return "Short Month"
            Case 3
                Return "Long Month"
            Case 4
                Return "No Month"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 0 and 1 defer to the system short or long date. Only code 2 means the separate day,
    ''' month and year settings apply.
    ''' </summary>
    Public Shared Function getSystemDefaultType(ByVal systemDefaultType As Integer) As String
        Select Case systemDefaultType
            Case 0
                Return "Use System Short Date"
            Case 1
                Return "Use System Long Date"
            Case 2
                Return "Not Using System Defaults"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Same short/long/none layout as getDayOfWeekType and getEraType. getYearFormat(1) gives "Long
    ''' Year".
    ''' </summary>
    Public Shared Function getYearFormat(ByVal yearFormat As Integer) As String
        Select Case yearFormat
            Case 0
                Return "Short Year"
            Case 1
                Return "Long Year"
            Case 2
                Return "No Year"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Despite "export" in its name, this lookup falls back to "Unknown", not to the "Undefined"
    ''' text that getExportMode and getExportSectionsOption return.
    ''' </summary>
    Public Shared Function getExportAreaKind(ByVal exportAreaKind As Integer) As String
        Select Case exportAreaKind
            Case 0
                Return "On Each Page"
            Case 1
                Return "Once Per Report"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Zero is explicitly "Unknown" as well as the fallback, so a zero code and an unlisted code
    ''' look the same. Codes 1 to 7 name the field kinds.
    ''' </summary>
    Public Shared Function getFieldKind(ByVal fieldKind As Integer) As String
        Select Case fieldKind
            Case 0
                Return "Unknown"
            Case 1
                Return "Database Field"
            Case 2
                Return "Formula Field"
            Case 3
                Return "Group Name Field"
            Case 4
                Return "Special Field"
            Case 5
                Return "Summary Field"
            Case 6
                Return "Parameter Field"
            Case 7
                Return "Running Total Field"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Only two codes are named. 0 replaces a null with its default value and 1 raises an exception
    ''' for it.
    ''' </summary>
    Public Shared Function getFormulaNullTreatmentKind(ByVal nullTreatment As Integer) As String
        Select Case nullTreatment
            Case 0
                Return "Convert to Default Value"
            Case 1
                Return "Exception for Null"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Zero is Crystal syntax and 1 Basic syntax. Any other value returns "Unknown", not either
    ''' syntax.
    ''' </summary>
    Public Shared Function getFormulaSyntaxKind(ByVal syntax As Integer) As String
        Select Case syntax
            Case 0
                Return "Crystal Syntax"
            Case 1
                Return "Basic Syntax"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' getHourFormat, getMinuteFormat and getSecondFormat share one code layout: 0 numeric, 1
    ''' numeric with no leading zero, 2 hidden. The same code therefore means the same thing for
    ''' each time part.
    ''' </summary>
    Public Shared Function getHourFormat(ByVal hourFormat As Integer) As String
        Select Case hourFormat
            Case 0
                Return "Numeric Hour"
            Case 1
                Return "Numeric Hour No Leading Zero"
            Case 2
                Return "No Hour"
            Case Else
                Return "Unknown"
        End Select
    End Function

    Public Shared Function getMinuteFormat(ByVal minuteFormat As Integer) As String
        Select Case minuteFormat
            Case 0
                Return "Numeric Minute"
            Case 1
                Return "Numeric Minute No Leading Zero"
            Case 2
                Return "No Minute"
            Case Else
                Return "Unknown"
        End Select
    End Function

    Public Shared Function getSecondFormat(ByVal secondFormat As Integer) As String
        Select Case secondFormat
            Case 0
                Return "Numeric Second"
            Case 1
                Return "Numeric Second No Leading Zero"
            Case 2
                Return "No Second"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' The codes do not match the hour counts: 0 returns "12 Hour" and 1 returns "24 Hour". Passing
    ''' 12 or 24 gives "Unknown".
    ''' </summary>
    Public Shared Function getTimeBase(ByVal timeBase As Integer) As String
        Select Case timeBase
            Case 0
                Return "12 Hour"
            Case 1
                Return "24 Hour"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 0 to 7 are contiguous. Zero is the named "None" case, distinct from the "Unknown"
    ''' fallback for 8 and above.
    ''' </summary>
    Public Shared Function getHyperlinkType(ByVal hyperlinkType As Integer) As String
        Select Case hyperlinkType
            Case 0
                Return "None"
            Case 1
                Return "Website on the Internet"
            Case 2
                Return "E-mail Address"
            Case 3
                Return "File"
            Case 4
                Return "Current Website Field Value"
            Case 5
                Return "Current E-mail Field Value"
            Case 6
                Return "Report Part Drilldown"
            Case 7
                Return "Another Report Object"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' The angle in degrees as text. Unlisted codes give "0", so the result always reads as a number.
    ''' </summary>
    Public Shared Function getTextRotationAngle(ByVal textRotationAngle As Integer) As String
        ' Codes come in, not degrees. 1 maps to "90" and 2 to "270", so passing an actual angle
        ' such as 90 falls to the Case Else and returns "0".
        Select Case textRotationAngle
            Case 0
                Return "0"
            Case 1
                Return "90"
            Case 2
                Return "270"
            Case Else
                Return "0"
        End Select
    End Function

    ''' <summary>
    ''' Two codes only. 0 is multiple-of-line spacing and 1 exact spacing.
    ''' </summary>
    Public Shared Function getLineSpacingType(ByVal lineSpacingType As Integer) As String
        Select Case lineSpacingType
            Case 0
                Return "Multiple"
            Case 1
                Return "Exact"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Zero is "No Line", a named style distinct from the "Unknown" fallback. Codes 1 to 4 are the
    ''' drawn styles.
    ''' </summary>
    Public Shared Function getLineStyle(ByVal lineStyle As Integer) As String
        Select Case lineStyle
            Case 0
                Return "No Line"
            Case 1
                Return "Single"
            Case 2
                Return "Double"
            Case 3
                Return "Dash"
            Case 4
                Return "Dot"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 0 to 3 are named. Zero means no negative marking, and 3 wraps the value in brackets.
    ''' </summary>
    Public Shared Function getNegativeFormat(ByVal negativeFormat As Integer) As String
        Select Case negativeFormat
            Case 0
                Return "Not Negative"
            Case 1
                Return "Leading Minus"
            Case 2
                Return "Trailing Minus"
            Case 3
                Return "Bracketed"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' From code 1 to 17 each step is one power of ten, with code 11 as the unit. Code k rounds to
    ''' 10^(k-11): code 9 gives 10^-2, "Round to Hundredth", and code 17 gives 10^6, "Round to
    ''' Million". Zero means no rounding.
    ''' </summary>
    Public Shared Function getRoundingFormat(ByVal roundingFormat As Integer) As String
        Select Case roundingFormat
            Case 0
                Return "No Rounding"
            Case 1
                Return "Round to Ten Billionth"
            Case 2
                Return "Round to Billionth"
            Case 3
                Return "Round to Hundred Millionth"
            Case 4
                Return "Round to Ten Millionth"
            Case 5
                Return "Round to Millionth"
            Case 6
                Return "Round to Hundred Thousandth"
            Case 7
                Return "Round to Ten Thousandth"
            Case 8
                Return "Round to Thousandth"
            Case 9
                Return "Round to Hundredth"
            Case 10
                Return "Round to Tenth"
            Case 11
                Return "Round to Unit"
            Case 12
                Return "Round to Ten"
            Case 13
                Return "Round to Hundred"
            Case 14
                Return "Round to Thousand"
            Case 15
                Return "Round to Ten Thousand"
            Case 16
                Return "Round to Hundred Thousand"
            Case 17
                Return "Round to Million"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 0 to 4 name the boolean display pairs. getOutputFormat(3) gives "Y or N" and 5 or
    ''' above gives "Unknown".
    ''' </summary>
    Public Shared Function getOutputFormat(ByVal outputFormat As Integer) As String
        Select Case outputFormat
            Case 0
                Return "True or False"
            Case 1
                Return "T or F"
            Case 2
                Return "Yes or No"
            Case 3
                Return "Y or N"
            Case 4
                Return "1 or 0"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 0 to 13 are contiguous, and 256 is the only named code beyond them. Values 14 to 255
    ''' and above 256 return "Unknown".
    ''' </summary>
    Public Shared Function getPaperSizeType(ByVal paperSize As Integer) As String
        Select Case paperSize
            Case 0
                Return "Default"
            Case 1
                Return "Letter"
            Case 2
                Return "Letter Small"
            Case 3
                Return "Tabloid"
            Case 4
                Return "Ledger"
            Case 5
                Return "Legal"
            Case 6
                Return "Statement"
            Case 7
                Return "Executive"
            Case 8
                Return "A3"
            Case 9
                Return "A4"
            Case 10
                Return "A4 Small"
            Case 11
                Return "A5"
            Case 12
                Return "B4"
            Case 13
                Return "B5"
            ' Code 256 stands apart from the 0 to 13 run, so any range test on paper size would
            ' miss it.
            Case 256
                Return "User Defined"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Numbering starts at 1 and skips 12 and 13 before Cassette at 14. Codes 0, 12 and 13
    ''' therefore return "Unknown".
    ''' </summary>
    Public Shared Function getPaperSourceType(ByVal paperSource As Integer) As String
        Select Case paperSource
            Case 1
                Return "Upper"
            Case 2
                Return "Lower"
            Case 3
                Return "Middle"
            Case 4
                Return "Manual"
            Case 5
                Return "Envelope"
            Case 6
                Return "Envelope Manual"
            Case 7
                Return "Auto"
            Case 8
                Return "Tractor"
            Case 9
                Return "Small Format"
            Case 10
                Return "Large Format"
            Case 11
                Return "Large Capacity"
            Case 14
                Return "Cassette"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Zero is "Default" and codes 1 to 3 are explicit duplex modes. Vertical is 2 and Horizontal
    ''' is 3.
    ''' </summary>
    Public Shared Function getPrinterDuplexType(ByVal printerDuplex As Integer) As String
        Select Case printerDuplex
            Case 0
                Return "Default"
            Case 1
                Return "Simplex"
            Case 2
                Return "Vertical"
            Case 3
                Return "Horizontal"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' "Null" for code 0 is a returned name, not a null reference. The function always returns a
    ''' non-empty string.
    ''' </summary>
    Public Shared Function getParagraphElementKind(ByVal elementKind As Integer) As String
        Select Case elementKind
            Case 0
                Return "Null"
            Case 1
                Return "Text"
            Case 2
                Return "Field"
            Case 3
                Return "Page Number"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 0 to 2 tell where a parameter comes from: the report, a stored procedure or a query.
    ''' </summary>
    Public Shared Function GetParameterFieldType(ByVal parameterType As Integer) As String
        Select Case parameterType
            Case 0
                Return "Report Parameter"
            Case 1
                Return "Stored Procedure Parameter"
            Case 2
                Return "Query Parameter"
            Case Else
                Return "Unknown"
        End Select
    End Function

    Public Shared Function GetParameterSortMethodKind(ByVal sortMethod As Integer) As String
        Select Case sortMethod
            Case 0
                Return "No Sort"
            Case 1
                Return "By Value"
            Case 2
                Return "By Description"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 0 and 1 give the same texts as getSortDirection does for 0 and 1, but this table has
    ''' no Top N or Bottom N entries.
    ''' </summary>
    Public Shared Function GetParameterSortOrderKind(ByVal sortOrder As Integer) As String
        Select Case sortOrder
            Case 0
                Return "Ascending"
            Case 1
                Return "Descending"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Code 2 allows both forms together, so it is not the same as either 0 or 1 alone.
    ''' </summary>
    Public Shared Function getParameterValueRangeKind(ByVal valueRangeKind As Integer) As String
        Select Case valueRangeKind
            Case 0
                Return "Discrete"
            Case 1
                Return "Range"
            Case 2
                Return "Discrete and Range"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Two codes only. 0 is left to right and 1 right to left.
    ''' </summary>
    Public Shared Function getReadingOrder(ByVal readingOrder As Integer) As String
        Select Case readingOrder
            Case 0
                Return "Left to Right"
            Case 1
                Return "Right to Left"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 0 to 3 are named. Zero means no condition is set, distinct from the "Unknown"
    ''' fallback.
    ''' </summary>
    Public Shared Function getRunningTotalConditionType(ByVal conditionType As Integer) As String
        Select Case conditionType
            Case 0
                Return "No Condition"
            Case 1
                Return "On Change of Field"
            Case 2
                Return "On Change of Group"
            Case 3
                Return "Formula"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 0 to 19 are contiguous and all named. getSummaryOperationType(9) returns "Distinct
    ''' Count" and 20 or above returns "Unknown".
    ''' </summary>
    Public Shared Function getSummaryOperationType(ByVal operation As Integer) As String
        Select Case operation
            Case 0
                Return "Sum"
            Case 1
                Return "Average"
            Case 2
                Return "Sample Variance"
            Case 3
                Return "Sample Standard Deviation"
            Case 4
                Return "Maximum"
            Case 5
                Return "Minimum"
            Case 6
                Return "Count"
            Case 7
                Return "Population Variance"
            Case 8
                Return "Population Standard Deviation"
            Case 9
                Return "Distinct Count"
            Case 10
                Return "Correlation"
            Case 11
                Return "Covariance"
            Case 12
                Return "Weighted Average"
            Case 13
                Return "Median"
            Case 14
                Return "Percentile"
            Case 15
                Return "Nth Largest"
            Case 16
                Return "Nth Smallest"
            Case 17
                Return "Mode"
            Case 18
                Return "Nth Most Frequent"
            Case 19
                Return "Percentage"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 0 to 2 name plain, RTF and HTML text. Anything else returns "Unknown".
    ''' </summary>
    Public Shared Function getTextFormat(ByVal textFormat As Integer) As String
        Select Case textFormat
            Case 0
                Return "Standard Text"
            Case 1
                Return "RTF Text"
            Case 2
                Return "HTML Text"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Names a special field by its value type, e.g. "Special Field (Number)" for a page number;
    ''' the overload taking the data source name tells which special field it is.
    ''' </summary>
    Public Shared Function getSpecialFieldType(ByVal fieldValueType As Integer) As String
        ' The name is built by wrapping getFieldType's result. getSpecialFieldType(6) yields
        ' "Special Field (Number)", and an unlisted code such as 19 yields "Special Field
        ' (Unknown)", never a bare "Unknown".
        Return "Special Field (" & getFieldType(fieldValueType) & ")"
    End Function

    ''' <summary>
    ''' A special field's data source name, as in "PageNumber", to its display name.
    ''' </summary>
    Public Shared Function getSpecialFieldType(ByVal dataSourceName As String) As String
        ' Names are matched whole. "FileName" returns "File Path and Name", "PageNofM" returns
        ' "Page N of M", and any unlisted name, including Nothing, reaches the Case Else.
        Select Case dataSourceName
            Case "PrintDate"
                Return "Print Date"
            Case "PrintTime"
                Return "Print Time"
            Case "ModificationDate"
                Return "Modification Date"
            Case "ModificationTime"
                Return "Modification Time"
            Case "DataDate"
                Return "Data Date"
            Case "DataTime"
                Return "Data Time"
            Case "RecordNumber"
                Return "Record Number"
            Case "PageNumber"
                Return "Page Number"
            Case "GroupNumber"
                Return "Group Number"
            Case "TotalPageCount"
                Return "Total Page Count"
            Case "PageNofM"
                Return "Page N of M"
            Case "ReportTitle"
                Return "Report Title"
            Case "ReportComments"
                Return "Report Comments"
            Case "RecordSelection"
                Return "Record Selection"
            Case "GroupSelection"
                Return "Group Selection"
            Case "FileName"
                Return "File Path and Name"
            Case "FileAuthor"
                Return "File Author"
            Case "FileCreationDate"
                Return "File Creation Date"
            Case "CurrentCEUserName"
                Return "Current User Name"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' The data type a special field gives, named as getFieldType names it.
    ''' </summary>
    Public Shared Function getSpecialFieldDataType(ByVal dataSourceName As String) As String
        ' The same nineteen names that getSpecialFieldType(String) recognizes appear here, each in
        ' exactly one group. A name that gets a display name there also gets a type here, and an
        ' unknown name gives "Unknown" from both.
        Select Case dataSourceName
            Case "RecordNumber", "PageNumber", "GroupNumber", "TotalPageCount"
                Return "Number"
            Case "PrintDate", "ModificationDate", "DataDate", "FileCreationDate"
                Return "Date"
            Case "PrintTime", "ModificationTime", "DataTime"
                Return "Time"
            ' PageNofM is grouped with the text fields, so it returns "String" rather than
            ' "Number", unlike PageNumber and TotalPageCount.
            Case "PageNofM", "ReportTitle", "ReportComments", "RecordSelection", "GroupSelection", "FileName", "FileAuthor", "CurrentCEUserName"
                Return "String"
            Case Else
                Return "Unknown"
        End Select
    End Function
End Class
