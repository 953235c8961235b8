Imports CrystalDecisions.ReportAppServer.ReportDefModel
''' <summary>
''' Turns the SDK condition formula collections into lists of RMConditionalFormula, each paired with
''' a display label. Only formulas with text are kept, so an object without conditional formatting
''' yields an empty list and never Nothing.
''' </summary>
Public Class ConditionalFormulaHelper

    ''' <summary>
    ''' Three cases count as empty: Nothing, a formula whose text is Nothing, and "".
    ''' Whitespace-only text is not empty and is kept.
    ''' </summary>
    Private Shared Function isEmpty(ByVal condFormula As ISCRConditionFormula) As Boolean
        ' OrElse short-circuits left to right, so Text is read only after the formula is known to
        ' be non-Nothing, and Equals("") runs only on a non-Nothing Text; with plain Or all three
        ' tests would run and a Nothing formula would throw here.
        If condFormula Is Nothing OrElse condFormula.Text Is Nothing OrElse condFormula.Text.Equals("") Then
            Return True
        End If

        ' Reached for any text with at least one character, so a formula whose text is "  " is
        ' reported as set and later appears in a result list.
        Return False
    End Function

    ''' <summary>
    ''' Every list function below funnels through this helper, which appends at most one entry to
    ''' the caller's list in place and returns nothing. condFormulas is read with .formula, so it
    ''' must not be Nothing. The enum values passed by the callers widen to Integer here.
    ''' </summary>
    Private Shared Sub getConditionalFormula(ByVal formulaProperty As String, ByRef condFormulas As ISCRConditionFormulas, ByVal rmCondFormulas As List(Of RMConditionalFormula), ByVal formulaType As Integer)
        ' formulaType is used as the index into the SDK collection. The label is only display text
        ' and is never checked against that index.
        Dim condFormula As ISCRConditionFormula = condFormulas.formula(formulaType)
        ' A slot that exists but holds no text is skipped, so the caller's list grows only for set
        ' formulas. For example, if only index 2 holds "5", the page margin call returns one
        ' entry, "Left Margin" with "5".
        If Not ConditionalFormulaHelper.isEmpty(condFormula) Then
            ' The label and the text read from that slot form the entry, so the label never comes
            ' from the SDK object itself.
            rmCondFormulas.Add(New RMConditionalFormula(formulaProperty, condFormula.Text))
        End If
    End Sub

#Region "Page Margin Conditional Formulas"
    ''' <summary>
    ''' Enum PageMarginType
    ''' </summary>
    ''' <remarks></remarks>
    Enum PageMarginType
        ''' <summary>
        ''' The members take the values 0 to 3 in declaration order, and those values are the
        ''' indices passed to condFormulas.formula. Reordering or inserting a member changes which
        ''' formula is read.
        ''' </summary>
        Top
        ''' <summary>
        ''' Bottom is 1, so "Bottom Margin" reads formula(1).
        ''' </summary>
        Bottom
        Left
        ''' <summary>
        ''' Right is 3, the highest index the page margin function reads.
        ''' </summary>
        Right
    End Enum


    ''' <summary>
    ''' Builds a new list on each call, so the caller owns the result and nothing is shared between
    ''' calls. Each of indices 0 to 3 is read exactly once.
    ''' </summary>
    Public Shared Function getPageMarginConditionalFormulas( _
                   ByVal condFormulas As ISCRConditionFormulas) As List(Of RMConditionalFormula)
        ' At most four entries, one per margin that has formula text, in top, bottom, left, right
        ' order.
        Dim condForms As New List(Of RMConditionalFormula)
        ' The order of these four calls, not the enum, fixes the order of the returned entries.
        getConditionalFormula("Top Margin", condFormulas, condForms, PageMarginType.Top)
        getConditionalFormula("Bottom Margin", condFormulas, condForms, PageMarginType.Bottom)
        getConditionalFormula("Left Margin", condFormulas, condForms, PageMarginType.Left)
        getConditionalFormula("Right Margin", condFormulas, condForms, PageMarginType.Right)

        ' Returned even when no call added anything, giving an empty list for a page with no
        ' margin formulas.
        Return condForms
    End Function
#End Region

#Region "Section Area Format Conditional Formulas"

    ''' <summary>
    ''' Enum SectionAreaType
    ''' </summary>
    ''' <remarks></remarks>
    Enum SectionAreaType

        ''' <summary>
        ''' Position in this list is the formula index, so SuppressOnHandout is 0 and
        ''' ClampPageFooter is 12.
        ''' </summary>
        SuppressOnHandout
        PrintAtBottom
        NewPageAfter
        NewPageBefore
        KeepTogether
        SuppressIfDuplicated
        ResetPageNumber
        underlaySection
        BackgroundColor
        HideForDrillDown
        GroupNumberPerPage
        RecordNumberPerPage
        ClampPageFooter
    End Enum

    ''' <summary>
    ''' Reads each of indices 0 to 12 once and returns up to 13 entries. For example, a section with
    ''' text only at KeepTogether (4) and BackgroundColor (8) gives "Background Color" first and
    ''' "Keep Together" second, though 4 is the lower index.
    ''' </summary>
    Public Shared Function getSectionAreaConditionalFormulas( _
                   ByVal condFormulas As ISCRConditionFormulas) As List(Of RMConditionalFormula)
        Dim condForms As New List(Of RMConditionalFormula)
        ' Result order follows these calls, not the enum order. Anything displaying the list gets
        ' this sequence.
        getConditionalFormula("Background Color", condFormulas, condForms, SectionAreaType.BackgroundColor)
        ' ClampPageFooter is 12, the last enum value, yet its entry comes second when set.
        getConditionalFormula("Clamp Page Footer", condFormulas, condForms, SectionAreaType.ClampPageFooter)
        getConditionalFormula("Hide for Drill Down", condFormulas, condForms, SectionAreaType.HideForDrillDown)
        getConditionalFormula("Keep Together", condFormulas, condForms, SectionAreaType.KeepTogether)
        getConditionalFormula("New Page After", condFormulas, condForms, SectionAreaType.NewPageAfter)
        getConditionalFormula("New Page Before", condFormulas, condForms, SectionAreaType.NewPageBefore)
        getConditionalFormula("Print At Bottom Of Page", condFormulas, condForms, SectionAreaType.PrintAtBottom)
        getConditionalFormula("Reset Page Number After", condFormulas, condForms, SectionAreaType.ResetPageNumber)
        getConditionalFormula("Suppress", condFormulas, condForms, SectionAreaType.SuppressOnHandout)
        getConditionalFormula("Suppress if Blank", condFormulas, condForms, SectionAreaType.SuppressIfDuplicated)
        getConditionalFormula("Underlay Section", condFormulas, condForms, SectionAreaType.underlaySection)
        ' Group Number Per Page (10) and Record Number Per Page (11) are read after Underlay
        ' Section (7), so when set they close the list.
        getConditionalFormula("Group Number Per Page", condFormulas, condForms, SectionAreaType.GroupNumberPerPage)
        getConditionalFormula("Record Number Per Page", condFormulas, condForms, SectionAreaType.RecordNumberPerPage)
        ' A new list per call; its length is the number of the 13 slots that hold text.
        Return condForms
    End Function
#End Region

#Region "Border Conditional Formulas"
    ''' <summary>
    ''' Enum BorderConditionalFormulas
    ''' </summary>
    ''' <remarks></remarks>
    Enum BorderConditionalFormulas
        ''' <summary>
        ''' Same index rule: LeftLineStyle is 0 and TightVertical is 8.
        ''' </summary>
        LeftLineStyle
        RightLineStyle
        TopLineStyle
        BottomLineStyle
        hasDropShadow
        BackgroundColor
        BorderColor
        TightHorizontal
        TightVertical
    End Enum

    ''' <summary>
    ''' Reads each of indices 0 to 8 once, giving up to nine entries in label order. A border with
    ''' text at LeftLineStyle (0) and BorderColor (6) yields "Border Color" then "Left Line Style".
    ''' </summary>
    Public Shared Function getBorderConditionalFormulas( _
                   ByVal condFormulas As ISCRConditionFormulas) As List(Of RMConditionalFormula)
        Dim condForms As New List(Of RMConditionalFormula)
        getConditionalFormula("Background Color", condFormulas, condForms, BorderConditionalFormulas.BackgroundColor)
        getConditionalFormula("Border Color", condFormulas, condForms, BorderConditionalFormulas.BorderColor)
        getConditionalFormula("Bottom Line Style", condFormulas, condForms, BorderConditionalFormulas.BottomLineStyle)
        ' hasDropShadow is 4 in the enum, so this reads formula(4).
        getConditionalFormula("Has Drop Shadow", condFormulas, condForms, BorderConditionalFormulas.hasDropShadow)
        getConditionalFormula("Left Line Style", condFormulas, condForms, BorderConditionalFormulas.LeftLineStyle)
        getConditionalFormula("Right Line Style", condFormulas, condForms, BorderConditionalFormulas.RightLineStyle)
        getConditionalFormula("Tight Horizontal", condFormulas, condForms, BorderConditionalFormulas.TightHorizontal)
        getConditionalFormula("Tight Vertical", condFormulas, condForms, BorderConditionalFormulas.TightVertical)
        ' TopLineStyle is 2 but is read last, so it is always the final entry when set.
        getConditionalFormula("Top Line Style", condFormulas, condForms, BorderConditionalFormulas.TopLineStyle)
        Return condForms
    End Function

#End Region

#Region "Format Conditional Formulas"
    ''' <summary>
    ''' Enum ObjectFormatType
    ''' </summary>
    ''' <remarks></remarks>
    Enum ObjectFormatType
        ''' <summary>
        ''' suppress is 0 and deltaWidth is 11; new members must not shift the existing ones.
        ''' </summary>
        suppress
        enableKeepTogether
        enableCloseAtPageBreak
        horizontalAlignment
        enableCanGrow
        toolTipText
        rotation
        href
        cssClass
        displayString
        deltaX
        deltaWidth
    End Enum
    ''' <summary>
    ''' Reads each of indices 0 to 11 once and returns up to 12 entries, ordered by these calls.
    ''' cssClass (8) is read first and toolTipText (5) last.
    ''' </summary>
    Public Shared Function getObjectFormatConditionalFormulas( _
                    ByVal condFormulas As ISCRConditionFormulas) As List(Of RMConditionalFormula)
        Dim condForms As New List(Of RMConditionalFormula)
        getConditionalFormula("Css Class", condFormulas, condForms, ObjectFormatType.cssClass)
        getConditionalFormula("Delta Width", condFormulas, condForms, ObjectFormatType.deltaWidth)
        getConditionalFormula("Delta X", condFormulas, condForms, ObjectFormatType.deltaX)
        getConditionalFormula("Display String", condFormulas, condForms, ObjectFormatType.displayString)
        getConditionalFormula("Enable Can Grow", condFormulas, condForms, ObjectFormatType.enableCanGrow)
        getConditionalFormula("Enable Close At Page Break", condFormulas, condForms, ObjectFormatType.enableCloseAtPageBreak)
        ' The label "Keep Together" reads index 1, enableKeepTogether, so the label and the member
        ' name differ.
        getConditionalFormula("Keep Together", condFormulas, condForms, ObjectFormatType.enableKeepTogether)
        ' "Enable Suppress" reads index 0, the first enum value, though it sits in the middle of
        ' the result.
        getConditionalFormula("Enable Suppress", condFormulas, condForms, ObjectFormatType.suppress)
        getConditionalFormula("Horizontal Alignment", condFormulas, condForms, ObjectFormatType.horizontalAlignment)
        ' The label "Hyperlink" reads index 7, the href member.
        getConditionalFormula("Hyperlink", condFormulas, condForms, ObjectFormatType.href)
        getConditionalFormula("Rotation", condFormulas, condForms, ObjectFormatType.rotation)
        getConditionalFormula("Tool Tip Text", condFormulas, condForms, ObjectFormatType.toolTipText)
        Return condForms
    End Function
#End Region

#Region "Color Conditional Formulas"
    ''' <summary>
    ''' Enum ColorConditionalFormula
    ''' </summary>
    ''' <remarks></remarks>
    Enum ColorConditionalFormula
        ''' <summary>
        ''' Color is 0 and Underline is 5.
        ''' </summary>
        Color
        ''' <summary>
        ''' Name is 1, Style 2 and Size 3; Strikeout is 4.
        ''' </summary>
        Name
        Style
        Size
        Strikeout
        Underline
    End Enum
    ''' <summary>
    ''' Reads indices 0 to 5 once each and returns up to six entries. Calls take Size (3) before
    ''' Style (2), so a font with both set lists "Size" before "Style".
    ''' </summary>
    Public Shared Function getColorConditionalFormulas(ByVal condFormulas As ISCRConditionFormulas) As List(Of RMConditionalFormula)
        Dim condForms As New List(Of RMConditionalFormula)
        getConditionalFormula("Color", condFormulas, condForms, ColorConditionalFormula.Color)
        getConditionalFormula("Name", condFormulas, condForms, ColorConditionalFormula.Name)
        getConditionalFormula("Size", condFormulas, condForms, ColorConditionalFormula.Size)
        getConditionalFormula("Strikeout", condFormulas, condForms, ColorConditionalFormula.Strikeout)
        getConditionalFormula("Style", condFormulas, condForms, ColorConditionalFormula.Style)
        getConditionalFormula("Underline", condFormulas, condForms, ColorConditionalFormula.Underline)
        ' Empty when none of the six slots has text, never Nothing.
        Return condForms
    End Function
#End Region

#Region "Picture Conditional Formulas"
    'Graphic Location

    Public Shared Function getGraphicLocationConditionalFormula(ByVal condFormula As ConditionFormula) As RMConditionalFormula
        ' Unlike the list functions, this has no empty check: an empty formula still yields an
        ' entry, and Nothing fails when .Text is read.
        Return New RMConditionalFormula("Graphic Location", condFormula.Text)
    End Function

#End Region

#Region "Boolean Field Output Format"
    ''' <summary>
    ''' Declared inside the class without a modifier, so like the other enums here it is Public and
    ''' visible to callers. Its one value, 0, is the index read by getBooleanFieldConditionFormulas.
    ''' </summary>
    Enum BooleanFieldFormatType
        ''' <summary>
        ''' With a single member, the index passed is always 0.
        ''' </summary>
        OutputFormat
    End Enum

    ''' <summary>
    ''' Returns either an empty list or a single "Output Format" entry, depending on whether slot 0
    ''' holds text.
    ''' </summary>
    Public Shared Function getBooleanFieldConditionFormulas(ByVal condFormulas As ISCRConditionFormulas) As List(Of RMConditionalFormula)
        Dim condForms As New List(Of RMConditionalFormula)
        getConditionalFormula("Output Format", condFormulas, condForms, BooleanFieldFormatType.OutputFormat)
        Return condForms
    End Function

#End Region

#Region "Common Field Format"
    ''' <summary>
    ''' Two values, 0 and 1, read by getCommonFieldFormatConditionalFormula.
    ''' </summary>
    Enum CommonFieldFormatType
        ''' <summary>
        ''' SuppressIfDuplicated is 0 and SystemDefault is 1.
        ''' </summary>
        SuppressIfDuplicated
        SystemDefault
    End Enum

    ''' <summary>
    ''' Here the call order matches the enum order, so index 0 comes before index 1 in the result,
    ''' and there are at most two entries.
    ''' </summary>
    Public Shared Function getCommonFieldFormatConditionalFormula(ByVal condFormulas As ISCRConditionFormulas) As List(Of RMConditionalFormula)
        Dim condForms As New List(Of RMConditionalFormula)
        getConditionalFormula("Suppress If Duplicated", condFormulas, condForms, CommonFieldFormatType.SuppressIfDuplicated)
        getConditionalFormula("System Default", condFormulas, condForms, CommonFieldFormatType.SystemDefault)
        Return condForms
    End Function

#End Region

#Region "Date Field Format"

    ''' <summary>
    ''' Values run 0 to 13 and each is read once by getDateFieldFormatCondFormulas.
    ''' </summary>
    Enum DateFieldFormatType
        ''' <summary>
        ''' YearFormat is 0 through DateSuffixSeparator at 13; keep this order.
        ''' </summary>
        YearFormat
        MonthFormat
        DayFormat
        SystemDefaultType
        DateOrder
        dayOfWeekType
        dayOfWeekSeparator
        dayOfWeekPosition
        FirstSeparator
        DateSecondSeparator
        EraType
        CalendarType
        DatePrefixSeparator
        DateSuffixSeparator
    End Enum

    ''' <summary>
    ''' Up to 14 entries, in call order. CalendarType (11) is read first and YearFormat (0) last, so
    ''' a date field with text in both slots lists "Calendar Type" before "Year Format".
    ''' </summary>
    Public Shared Function getDateFieldFormatCondFormulas(ByVal condFormulas As ISCRConditionFormulas) As List(Of RMConditionalFormula)
        Dim condForms As New List(Of RMConditionalFormula)
        getConditionalFormula("Calendar Type", condFormulas, condForms, DateFieldFormatType.CalendarType)
        getConditionalFormula("First Separator", condFormulas, condForms, DateFieldFormatType.FirstSeparator)
        ' "Date Order" (4) is read between First Separator (8) and Date Prefix Separator (12), so
        ' its place in the result is not alphabetical by label.
        getConditionalFormula("Date Order", condFormulas, condForms, DateFieldFormatType.DateOrder)
        getConditionalFormula("Date Prefix Separator", condFormulas, condForms, DateFieldFormatType.DatePrefixSeparator)
        getConditionalFormula("Date Second Separator", condFormulas, condForms, DateFieldFormatType.DateSecondSeparator)
        getConditionalFormula("Date Suffix Separator", condFormulas, condForms, DateFieldFormatType.DateSuffixSeparator)
        getConditionalFormula("Day Format", condFormulas, condForms, DateFieldFormatType.DayFormat)
        getConditionalFormula("Day of Week Position", condFormulas, condForms, DateFieldFormatType.dayOfWeekPosition)
        getConditionalFormula("Day of Week Separator", condFormulas, condForms, DateFieldFormatType.dayOfWeekSeparator)
        getConditionalFormula("Day of Week Type", condFormulas, condForms, DateFieldFormatType.dayOfWeekType)
        getConditionalFormula("Era Type", condFormulas, condForms, DateFieldFormatType.EraType)


        ' The calls go on after the blank lines. MonthFormat is 1 and SystemDefaultType is 3.
        getConditionalFormula("Month Format", condFormulas, condForms, DateFieldFormatType.MonthFormat)
        getConditionalFormula("System Default Type", condFormulas, condForms, DateFieldFormatType.SystemDefaultType)
        ' YearFormat is 0; reading it last puts the lowest index at the end of the result.
        getConditionalFormula("Year Format", condFormulas, condForms, DateFieldFormatType.YearFormat)
        Return condForms
    End Function

#End Region

#Region "DateTime Field Format"

    ''' <summary>
    ''' Two values, 0 and 1, read in that order by getDateTimeFormatCondFormulas.
    ''' </summary>
    Enum DateTimeFieldFormatType
        ''' <summary>
        ''' DateTimeOrder is 0 and DateTimeSeparator is 1.
        ''' </summary>
        DateTimeOrder
        DateTimeSeparator
    End Enum

    ''' <summary>
    ''' At most two entries, "Date Time Order" before "Date Time Separator" when both are set.
    ''' </summary>
    Public Shared Function getDateTimeFormatCondFormulas(ByVal condFormulas As ISCRConditionFormulas) As List(Of RMConditionalFormula)
        Dim condForms As New List(Of RMConditionalFormula)
        getConditionalFormula("Date Time Order", condFormulas, condForms, DateTimeFieldFormatType.DateTimeOrder)
        getConditionalFormula("Date Time Separator", condFormulas, condForms, DateTimeFieldFormatType.DateTimeSeparator)
        Return condForms
    End Function

#End Region

#Region "Numeric Field Format"
    ''' <summary>
    ''' Values run 0 to 13. DecimalsSymbol (6) and DecimalSymbol (8) are separate members and so
    ''' separate slots.
    ''' </summary>
    Enum NumericFieldFormatType
        ''' <summary>
        ''' NDecimalPlaces is 0 through ZeroValueString at 13; keep this order.
        ''' </summary>
        NDecimalPlaces
        RoundingFormat
        EnableUseLeadZero
        NegativeFormat
        CurrencySymbolFormat
        EnableSuppressIfZero
        DecimalsSymbol
        thousandsSymbol
        DecimalSymbol
        CurrencySymbol
        OneCurrencySymbolPerPage
        CurrencyPosition
        DisplayReverseSign
        ZeroValueString
    End Enum
    ''' <summary>
    ''' Reads each of indices 0 to 13 once and returns up to 14 entries. The order follows these
    ''' calls, with CurrencyPosition (11) first and ZeroValueString (13) last.
    ''' </summary>
    Public Shared Function getNumericFieldFormatCondFormulas(ByVal condFormulas As ISCRConditionFormulas) As List(Of RMConditionalFormula)
        Dim condForms As New List(Of RMConditionalFormula)
        getConditionalFormula("Currency Position", condFormulas, condForms, NumericFieldFormatType.CurrencyPosition)
        getConditionalFormula("Currency Symbol", condFormulas, condForms, NumericFieldFormatType.CurrencySymbol)
        getConditionalFormula("Currency Symbol Format", condFormulas, condForms, NumericFieldFormatType.CurrencySymbolFormat)
        getConditionalFormula("Decimal Symbol", condFormulas, condForms, NumericFieldFormatType.DecimalSymbol)
        getConditionalFormula("Display Reverse Sign", condFormulas, condForms, NumericFieldFormatType.DisplayReverseSign)
        ' The label "Suppress if Zero" reads index 5, EnableSuppressIfZero.
        getConditionalFormula("Suppress if Zero", condFormulas, condForms, NumericFieldFormatType.EnableSuppressIfZero)
        getConditionalFormula("Enable Use Lead Zero", condFormulas, condForms, NumericFieldFormatType.EnableUseLeadZero)
        getConditionalFormula("N Decimal Places", condFormulas, condForms, NumericFieldFormatType.NDecimalPlaces)
        getConditionalFormula("Negative Format", condFormulas, condForms, NumericFieldFormatType.NegativeFormat)
        getConditionalFormula("One Currency Symbol Per Page", condFormulas, condForms, NumericFieldFormatType.OneCurrencySymbolPerPage)
        getConditionalFormula("Rounding Format", condFormulas, condForms, NumericFieldFormatType.RoundingFormat)
        ' "Decimals Symbol" reads index 6, while "Decimal Symbol" a few calls up reads index 8, so
        ' a field can yield both entries.
        getConditionalFormula("Decimals Symbol", condFormulas, condForms, NumericFieldFormatType.DecimalsSymbol)
        getConditionalFormula("Thousands Symbol", condFormulas, condForms, NumericFieldFormatType.thousandsSymbol)
        getConditionalFormula("Zero Value String", condFormulas, condForms, NumericFieldFormatType.ZeroValueString)

        ' Empty when none of the 14 slots has text.
        Return condForms
    End Function

#End Region

#Region "Time Field Format"
    ''' <summary>
    ''' Values run 0 to 8. AmString (6) comes after PmString (5), so code that reads by position
    ''' must use these numbers, not the order of the labels.
    ''' </summary>
    Enum TimeFieldFormatType
        ''' <summary>
        ''' TimeBase is 0 through HourMinuteSeparator at 8; keep this order.
        ''' </summary>
        TimeBase
        AmPmFormat
        HourFormat
        MinuteFormat
        SecondFormat
        PmString
        AmString
        MinuteSecondSeparator
        HourMinuteSeparator
    End Enum

    ''' <summary>
    ''' Reads each of indices 0 to 8 once and returns up to nine entries. "AMPM Format" (1) is read
    ''' first, so it leads whenever it is set.
    ''' </summary>
    Public Shared Function getTimeFieldFormatCondFormulas(ByVal condFormulas As ISCRConditionFormulas) As List(Of RMConditionalFormula)
        Dim condForms As New List(Of RMConditionalFormula)
        getConditionalFormula("AMPM Format", condFormulas, condForms, TimeFieldFormatType.AmPmFormat)
        getConditionalFormula("AM String", condFormulas, condForms, TimeFieldFormatType.AmString)
        getConditionalFormula("Hour Format", condFormulas, condForms, TimeFieldFormatType.HourFormat)
        getConditionalFormula("Hour Minute Separator", condFormulas, condForms, TimeFieldFormatType.HourMinuteSeparator)
        getConditionalFormula("Minute Format", condFormulas, condForms, TimeFieldFormatType.MinuteFormat)
        getConditionalFormula("Minute Second Separator", condFormulas, condForms, TimeFieldFormatType.MinuteSecondSeparator)
        getConditionalFormula("PM String", condFormulas, condForms, TimeFieldFormatType.PmString)
        getConditionalFormula("Second Format", condFormulas, condForms, TimeFieldFormatType.SecondFormat)
        ' TimeBase is 0 but is read last, so its entry ends the list when present.
        getConditionalFormula("Time Base", condFormulas, condForms, TimeFieldFormatType.TimeBase)

        ' A new list per call; a time field with no conditional formulas gives an empty list.
        Return condForms
    End Function
#End Region

End Class
