Option Explicit On
Option Strict On
Imports CrystalDecisions.ReportAppServer


''' <summary>
''' Time field format. AM/PM, hour, minute, second and time base become text through LookupHelper.
''' The AM and PM strings and both separators are copied as given.
''' </summary>
Public Class RMTimeFormat
    ''' <summary>
    ''' Holds the text that LookupHelper returns, not the raw value from the report format; the
    ''' hour, minute, second and time base fields work the same way.
    ''' </summary>
    Private _AMPMFormat As String
    ''' <summary>
    ''' The value is not checked, so an empty or Nothing string from the report is stored as it is.
    ''' </summary>
    Private _AMString As String
    Private _ConditionFormulas As List(Of RMConditionalFormula)

    Private _HourFormat As String
    Private _HourMinuteSeparator As String
    Private _MinuteFormat As String
    Private _MinuteSecondSeparator As String
    Private _PMString As String
    Private _SecondFormat As String
    Private _TimeBase As String


    ''' <summary>
    ''' Every value is read once from the Report Application Server format object inside the With
    ''' block, and no reference to crTimeFormat is kept, so later changes to that object are not
    ''' reflected here.
    ''' </summary>
    Public Sub New(ByVal crTimeFormat As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRTimeFieldFormat)
        With crTimeFormat
            ' Each enumerated setting goes through its own LookupHelper function, so the stored
            ' text depends only on that helper's mapping.
            _AMPMFormat = LookupHelper.getAMPMFormat(.AMPMFormat)
            _AMString = .AMString
            ' Uses the time-field variant of the formula helper. The formulas are kept for callers
            ' but are not printed by ToString.
            _ConditionFormulas = ConditionalFormulaHelper.getTimeFieldFormatCondFormulas(.ConditionFormulas)

            _HourFormat = LookupHelper.getHourFormat(.HourFormat)
            _HourMinuteSeparator = .HourMinuteSeparator
            _MinuteFormat = LookupHelper.getMinuteFormat(.MinuteFormat)
            _MinuteSecondSeparator = .MinuteSecondSeparator
            _PMString = .PMString
            _SecondFormat = LookupHelper.getSecondFormat(.SecondFormat)
            _TimeBase = LookupHelper.getTimeBase(.TimeBase)
        End With

    End Sub


    ''' <summary>
    ''' The properties have no setters, so the string values are fixed once the constructor has run.
    ''' </summary>
    Public ReadOnly Property AMPMFormat() As String
        Get
            Return _AMPMFormat
        End Get
    End Property

    Public ReadOnly Property AMString() As String
        Get
            Return _AMString
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored list itself, so a caller that adds or removes items changes what every
    ''' later caller sees.
    ''' </summary>
    Public ReadOnly Property ConditionFormulas() As List(Of RMConditionalFormula)
        Get
            Return _ConditionFormulas
        End Get
    End Property

    Public ReadOnly Property HourFormat() As String
        Get
            Return _HourFormat
        End Get
    End Property

    Public ReadOnly Property HourMinuteSeparator() As String
        Get
            Return _HourMinuteSeparator
        End Get
    End Property

    Public ReadOnly Property MinuteFormat() As String
        Get
            Return _MinuteFormat
        End Get
    End Property

    Public ReadOnly Property MinuteSecondSeparator() As String
        Get
            Return _MinuteSecondSeparator
        End Get
    End Property

    Public ReadOnly Property PMString() As String
        Get
            Return _PMString
        End Get
    End Property

    Public ReadOnly Property SecondFormat() As String
        Get
            Return _SecondFormat
        End Get
    End Property

    Public ReadOnly Property TimeBase() As String
        Get
            Return _TimeBase
        End Get
    End Property

    ''' <summary>
    ''' All nine settings are printed whatever their values, in a fixed order. Conditional formulas
    ''' are left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim returnString As String
        ' Concatenation with & treats a Nothing string as empty, so a missing AM string prints as
        ' "AM String = , ", and a colon separator makes the fourth pair read "Hour/Minute
        ' Separator = :, ".
        returnString = "AM/PM Format = " & _AMPMFormat & ", " & _
              "AM String = " & _AMString & ", " & _
              "Hour Format = " & _HourFormat & ", " & _
              "Hour/Minute Separator = " & _HourMinuteSeparator & ", " & _
              "Minute Format = " & _MinuteFormat & ", " & _
              "Minute/Second Separator = " & _MinuteSecondSeparator & ", " & _
              "PM String = " & _PMString & ", " & _
              "Second Format = " & _SecondFormat & ", " & _
              "TimeBase = " & _TimeBase
        ' No separator follows the last pair, so the text ends with the time base value.
        Return returnString
    End Function

End Class
