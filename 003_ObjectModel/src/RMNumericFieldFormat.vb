' Captures a Crystal Reports numeric field format as display-ready values. LookupHelper turns the
' enumerated settings (currency position, currency symbol format, negative format and rounding)
' into text. ConditionalFormulaHelper converts the condition formulas, and the symbols, flags and
' decimal count are copied directly. Everything is set once in the constructor and exposed through
' read-only properties. ToString joins every setting except the condition formulas into one
' comma-separated line.
Option Explicit On
Imports CrystalDecisions.ReportAppServer

Public Class RMNumericFieldFormat
  ''' <summary>
  ''' ConditionFormulas returns this same list instance. A caller that adds to or removes from it
  ''' changes the list held by this object.
  ''' </summary>
  Private _ConditionFormulas As List(Of RMConditionalFormula)
Private _CurrencyPosition As String
Private _CurrencySymbol As String
Private _CurrencySymbolFormat As String
Private _DecimalSymbol As String
Private _DisplayReverseSign As Boolean
Private _EnableSuppressIfZero As Boolean
Private _EnableUseLeadZero As Boolean
Private _NDecimalPlaces As Int32
Private _NegativeFormat As String
Private _OneCurrencySymbolPerPage As Boolean
Private _RoundingFormat As String
Private _ThousandsSeparator As String
Private _ThousandSymbol As String
Private _ZeroValueString As String


  Public Sub New(ByVal crNumericFieldFormat As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRNumericFieldFormat)
    With crNumericFieldFormat
      ' The four LookupHelper calls produce the stored strings for the enumerated settings.
      ' Symbols such as CurrencySymbol, DecimalSymbol and ThousandsSeparator are kept exactly as
      ' the report defines them.
      _ConditionFormulas = ConditionalFormulaHelper.getNumericFieldFormatCondFormulas(.ConditionFormulas)
      _CurrencyPosition = LookupHelper.getCurrencyPositionFormat(.CurrencyPosition)
      _CurrencySymbol = .CurrencySymbol
      _CurrencySymbolFormat = LookupHelper.getCurrencySymbolFormat(.CurrencySymbolFormat)
      _DecimalSymbol = .DecimalSymbol
      _DisplayReverseSign = .DisplayReverseSign
      _EnableSuppressIfZero = .EnableSuppressIfZero
      _EnableUseLeadZero = .EnableUseLeadZero
      _NDecimalPlaces = .NDecimalPlaces
      _NegativeFormat = LookupHelper.getNegativeFormat(.NegativeFormat)
      _OneCurrencySymbolPerPage = .OneCurrencySymbolPerPage
      _RoundingFormat = LookupHelper.getRoundingFormat(.RoundingFormat)
      _ThousandsSeparator = .ThousandsSeparator
      _ThousandSymbol = .ThousandSymbol
      _ZeroValueString = .ZeroValueString
    End With
  End Sub

  Public ReadOnly Property ConditionFormulas() As List(Of RMConditionalFormula)
    Get
      Return _ConditionFormulas
    End Get
  End Property

  Public ReadOnly Property CurrencyPosition() As String
    Get
      Return _CurrencyPosition
    End Get
  End Property

  Public ReadOnly Property CurrencySymbol() As String
    Get
      Return _CurrencySymbol
    End Get
  End Property


  Public ReadOnly Property CurrencySymbolFormat() As String
    Get
      Return _CurrencySymbolFormat
    End Get
  End Property

  Public ReadOnly Property DecimalSymbol() As String
    Get
      Return _DecimalSymbol
    End Get
  End Property


  Public ReadOnly Property DisplayReverseSign() As Boolean
    Get
      Return _DisplayReverseSign
    End Get
  End Property


  Public ReadOnly Property EnableSuppressIfZero() As Boolean
    Get
      Return _EnableSuppressIfZero
    End Get
  End Property


  Public ReadOnly Property EnableUseLeadZero() As Boolean
    Get
      Return _EnableUseLeadZero
    End Get
  End Property

  Public ReadOnly Property NDecimalPlaces() As Int32
    Get
      Return _NDecimalPlaces
    End Get
  End Property

  Public ReadOnly Property NegativeFormat() As String
    Get
      Return _NegativeFormat
    End Get
  End Property

  ''' <summary>
  ''' This property is declared As Object, so the Boolean flag comes back boxed. Callers need a cast
  ''' to use it as a Boolean where Option Strict is on.
  ''' </summary>
  Public ReadOnly Property OneCurrencySymbolPerPage() As Object
    Get
      Return _OneCurrencySymbolPerPage
    End Get
  End Property

  Public ReadOnly Property RoundingFormat() As String
    Get
      Return _RoundingFormat
    End Get
  End Property

  Public ReadOnly Property ThousandsSeparator() As String
    Get
      Return _ThousandsSeparator
    End Get
  End Property

  Public ReadOnly Property ThousandSymbol() As String
    Get
      Return _ThousandSymbol
    End Get
  End Property


  Public ReadOnly Property ZeroValueString() As String
    Get
      Return _ZeroValueString
    End Get
  End Property

  ''' <summary>
  ''' The text starts with a leading space and lists the settings in field order. Booleans print as
  ''' True or False. For example, a two-place format contributes "Num Decimal Places = 2".
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim returnString As String
    returnString = " Currency Position = " & _CurrencyPosition & ", " & _
          "Currency Symbol = " & _CurrencySymbol & ", " & _
          "Currency Symbol Format = " & _CurrencySymbolFormat & ", " & _
          "Decimal Symbol = " & _DecimalSymbol & ", " & _
          "Display Reverse Sign = " & _DisplayReverseSign & ", " & _
          "Enable Suppress If Zero = " & _EnableSuppressIfZero & ", " & _
          "Enable Use Lead Zero = " & _EnableUseLeadZero & ", " & _
          "Num Decimal Places = " & _NDecimalPlaces & ", " & _
          "Negative Format = " & _NegativeFormat & ", " & _
          "One Currency Symbol Per Page = " & _OneCurrencySymbolPerPage & ", " & _
          "Rounding Format = " & _RoundingFormat & ", " & _
          "Thousands Separator = " & _ThousandsSeparator & ", " & _
          "Thousand Symbol = " & _ThousandSymbol & ", " & _
          "Zero Value String = " & _ZeroValueString

    Return returnString
  End Function

End Class
