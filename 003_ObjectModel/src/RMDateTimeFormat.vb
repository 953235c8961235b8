' Holds the date-time display settings of a Crystal Reports field format as text. The order is
' translated by LookupHelper.getDateTimeOrder, the separator is copied as is, and the condition
' formulas are converted by ConditionalFormulaHelper.
Option Explicit On
Option Strict On
Imports CrystalDecisions.ReportAppServer

Public Class RMDateTimeFormat
  Private _ConditionFormulas As List(Of RMConditionalFormula)

  Private _DateTimeOrder As String
  Private _DateTimeSeparator As String


  Public Sub New(ByVal crDateTimeFormat As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateTimeFieldFormat)
    With crDateTimeFormat
      _ConditionFormulas = ConditionalFormulaHelper.getDateTimeFormatCondFormulas(.ConditionFormulas)
      _DateTimeOrder = LookupHelper.getDateTimeOrder(.DateTimeOrder)
      _DateTimeSeparator = .DateTimeSeparator
    End With
  End Sub

  Public ReadOnly Property ConditionFormulas() As List(Of RMConditionalFormula)
    Get
      Return _ConditionFormulas
    End Get
  End Property

  Public ReadOnly Property DateTimeOrder() As String
    Get
      Return _DateTimeOrder
    End Get
  End Property

  Public ReadOnly Property DateTimeSeparator() As String
    Get
      Return _DateTimeSeparator
    End Get
  End Property

  ''' <summary>
  ''' Shows only the order and the separator. The condition formulas are not part of the text.
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim returnString As String
    returnString = "Date Time Order = " & _DateTimeOrder & ", " & _
          "Date Time Separator = " & _DateTimeSeparator
    Return returnString
  End Function

End Class
