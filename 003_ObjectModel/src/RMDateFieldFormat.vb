' Captures a Crystal Reports date field format as text in a single constructor pass, so callers
' can read or print it without touching the report API again. LookupHelper turns the calendar
' type, date order, day, day-of-week, era, month, year and system-default settings into strings.
' The separators and the class name are copied exactly as given. The condition formulas go through
' a date-specific ConditionalFormulaHelper routine. Every value is exposed through a read-only
' property, and ToString joins most of them into one line.
Imports CrystalDecisions.ReportAppServer.ReportDefModel

Public Class RMDateFieldFormat

#Region "Member Variables"

    ''' <summary>
    ''' Fields filled by a LookupHelper call hold that helper's text, not the source enumeration
    ''' value, so any code comparing them must compare against that text.
    ''' </summary>
    Private _CalendarType As String
    Private _ClassName As String
    Private _ConditionFormulas As List(Of RMConditionalFormula)
    ''' <summary>
    ''' The four date separators, like the day-of-week separator below, are kept exactly as the
    ''' source returns them, with no translation.
    ''' </summary>
    Private _DateFirstSeparator As String
    Private _DateOrder As String
    Private _DatePrefixSeparator As String
    Private _DateSecondSeparator As String
    Private _DateSuffixSeparator As String
    Private _DayFormat As String
    Private _DayOfWeekPosition As String
    Private _DayOfWeekSeparator As String
    Private _DayOfWeekType As String
    Private _EraType As String
    Private _MonthFormat As String
    Private _SystemDefaultType As String
    Private _YearFormat As String

#End Region

#Region "Constructor"


    ''' <summary>
    ''' Each field is assigned only here and nothing else writes to it, so an instance keeps the
    ''' same values for its whole lifetime.
    ''' </summary>
    Public Sub New(ByVal crDateFieldFormat As ISCRDateFieldFormat)

        With crDateFieldFormat
            _CalendarType = LookupHelper.getCalendarType(.CalendarType)
            _ClassName = .ClassName
            ' Date formats use their own routine, separate from the ones the boolean and common
            ' field format wrappers call.
            _ConditionFormulas = ConditionalFormulaHelper.getDateFieldFormatCondFormulas(.ConditionFormulas)
            _DateFirstSeparator = .DateFirstSeparator
            _DateOrder = LookupHelper.getDateOrder(.DateOrder)
            _DatePrefixSeparator = .DatePrefixSeparator
            _DateSecondSeparator = .DateSecondSeparator
            _DateSuffixSeparator = .DateSuffixSeparator

            _DayFormat = LookupHelper.getDayFormat(.DayFormat)
            _DayOfWeekPosition = LookupHelper.getDayOfWeekPosition(.DayOfWeekPosition)
            ' This separator is copied raw, while the position and type on either side of it pass
            ' through LookupHelper.
            _DayOfWeekSeparator = .DayOfWeekSeparator
            _DayOfWeekType = LookupHelper.getDayOfWeekType(.DayOfWeekType)
            _EraType = LookupHelper.getEraType(.EraType)

            _MonthFormat = LookupHelper.getMonthFormat(.MonthFormat)
            _SystemDefaultType = LookupHelper.getSystemDefaultType(.SystemDefaultType)
            _YearFormat = LookupHelper.getYearFormat(.YearFormat)

        End With

    End Sub


#End Region

#Region "Properties"

    Public ReadOnly Property CalendarType() As String
        Get
            Return _CalendarType
        End Get
    End Property

    Public ReadOnly Property ClassName() As String
        Get
            Return _ClassName
        End Get
    End Property

    Public ReadOnly Property ConditionFormulas() As List(Of RMConditionalFormula)
        Get
            Return _ConditionFormulas
        End Get
    End Property

    Public ReadOnly Property DateFirstSeparator() As String
        Get
            Return _DateFirstSeparator
        End Get
    End Property

    Public ReadOnly Property DateOrder() As String
        Get
            Return _DateOrder
        End Get
    End Property

    Public ReadOnly Property DatePrefixSeparator() As String
        Get
            Return _DatePrefixSeparator
        End Get
    End Property

    Public ReadOnly Property DateSecondSeparator() As String
        Get
            Return _DateSecondSeparator
        End Get
    End Property

    Public ReadOnly Property DateSuffixSeparator() As String
        Get
            Return _DateSuffixSeparator
        End Get
    End Property

    Public ReadOnly Property DayFormat() As String
        Get
            Return _DayFormat
        End Get
    End Property

    Public ReadOnly Property DayOfWeekPosition() As String
        Get
            Return _DayOfWeekPosition
        End Get
    End Property

    Public ReadOnly Property DayOfWeekSeparator() As String
        Get
            Return _DayOfWeekSeparator
        End Get
    End Property


    Public ReadOnly Property DayOfWeekType() As String
        Get
            Return _DayOfWeekType
        End Get
    End Property

    Public ReadOnly Property EraType() As String
        Get
            Return _EraType
        End Get
    End Property

    Public ReadOnly Property MonthFormat() As String
        Get
            Return _MonthFormat
        End Get
    End Property

    Public ReadOnly Property SystemDefaultType() As String
        Get
            Return _SystemDefaultType
        End Get
    End Property

    Public ReadOnly Property YearFormat() As String
        Get
            Return _YearFormat
        End Get
    End Property

    ''' <summary>
    ''' Builds a comma-separated "Label = value" list in a fixed order, from calendar type to year
    ''' format, leaving out ClassName and the condition formulas. A Nothing separator concatenates
    ''' as empty text, giving output such as "Date First Separator = , Date Order = ...".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "Calendar Type = " & _CalendarType & ", Date First Separator = " & _DateFirstSeparator & ", Date Order = " & _DateOrder & ", Date Prefix Separator = " & _DatePrefixSeparator & ", Date Second Separator = " & _DateSecondSeparator & ", Date Suffix Separator = " & _DateSuffixSeparator & ", Day Format = " & _DayFormat & ", DOW Position = " & _DayOfWeekPosition & ", DOW Separator = " & _DayOfWeekSeparator & ", DOW Type = " & _DayOfWeekType & ", Ear Type = " & _EraType & ", Month Format = " & _MonthFormat & ", System Default Type = " & _SystemDefaultType & ", Year Format = " & _YearFormat
    End Function


#End Region

End Class
