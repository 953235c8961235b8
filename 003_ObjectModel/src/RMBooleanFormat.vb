' Wraps a Crystal Reports boolean field format in a read-only object. The constructor reads the
' source's condition formulas and output format once, passing them through
' ConditionalFormulaHelper and LookupHelper, and the two properties return those stored results.
Imports CrystalDecisions.ReportAppServer.ReportDefModel

Public Class RMBooleanFormat

#Region "Member Variables"

    Private _OutputFormat As String
    Private _conditionalFormulas As List(Of RMConditionalFormula)

#End Region

#Region "Constructor"

    Public Sub New(ByVal crBooleanFormat As ISCRBooleanFieldFormat)

        With crBooleanFormat
            _conditionalFormulas = ConditionalFormulaHelper.getBooleanFieldConditionFormulas(.ConditionFormulas)
            _OutputFormat = LookupHelper.getOutputFormat(.OutputFormat)
        End With

    End Sub


#End Region

#Region "Properties"


    Public ReadOnly Property conditionalFormulas() As List(Of RMConditionalFormula)
        Get
            Return _conditionalFormulas
        End Get
    End Property

    Public ReadOnly Property OutputFormat() As String
        Get
            Return _OutputFormat
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' Only the output format appears in this text; the condition formulas are left out.
        Return "Output Format = " & _OutputFormat
    End Function

#End Region

End Class
