' Groups the per-type formats of a Crystal Reports field format in one object. The constructor
' builds a wrapper for each of the seven sub-formats (Boolean, common, date, date-time, numeric,
' string and time) at once. Each wrapper reads its own values from the matching sub-object, and
' the read-only properties return those same wrappers.
Option Explicit On
Option Strict On
Imports CrystalDecisions.ReportAppServer

Public Class RMFieldFormat
  Private _BooleanFormat As RMBooleanFormat
  Private _CommonFormat As RMCommonFieldFormat
  Private _DateFormat As RMDateFieldFormat
  Private _DateTimeFormat As RMDateTimeFormat
  Private _NumericFormat As RMNumericFieldFormat
  Private _StringFormat As RMStringFieldFormat
  Private _TimeFormat As RMTimeFormat


  Public Sub New(ByVal crFieldFormat As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)
    ' Every sub-format is converted whatever the field's real type is. Each sub-object of
    ' crFieldFormat is therefore read here, even when the field uses only one of them.
    With crFieldFormat
      _BooleanFormat = New RMBooleanFormat(.BooleanFormat)
      _CommonFormat = New RMCommonFieldFormat(.CommonFormat)
      _DateFormat = New RMDateFieldFormat(.DateFormat)
      _DateTimeFormat = New RMDateTimeFormat(.DateTimeFormat)
      _NumericFormat = New RMNumericFieldFormat(.NumericFormat)
      _StringFormat = New RMStringFieldFormat(.StringFormat)
      _TimeFormat = New RMTimeFormat(.TimeFormat)
    End With
  End Sub

  Public ReadOnly Property BooleanFormat() As RMBooleanFormat
    Get
      Return _BooleanFormat
    End Get
  End Property

  Public ReadOnly Property CommonFormat() As RMCommonFieldFormat
    Get
      Return _CommonFormat
    End Get
  End Property

  Public ReadOnly Property DateFormat() As RMDateFieldFormat
    Get
      Return _DateFormat
    End Get
  End Property

  Public ReadOnly Property DateTimeFormat() As RMDateTimeFormat
    Get
      Return _DateTimeFormat
    End Get
  End Property

  Public ReadOnly Property NumericFormat() As RMNumericFieldFormat
    Get
      Return _NumericFormat
    End Get
  End Property

  Public ReadOnly Property StringFormat() As RMStringFieldFormat
    Get
      Return _StringFormat
    End Get
  End Property

  Public ReadOnly Property TimeFormat() As RMTimeFormat
    Get
      Return _TimeFormat
    End Get
  End Property

End Class
