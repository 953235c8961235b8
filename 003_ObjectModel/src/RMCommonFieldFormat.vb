' Holds a read-only copy of a Crystal Reports common field format. The constructor converts the
' condition formulas through ConditionalFormulaHelper and reads the two Boolean switches straight
' from the source, and none of these values change afterward.
Imports CrystalDecisions.ReportAppServer.ReportDefModel

Public Class RMCommonFieldFormat

#Region "Member Variables"

    Private _ConditionFormulas As List(Of RMConditionalFormula)
    Private _EnableSuppressIfDuplicated As Boolean
    Private _EnableSystemDefault As Boolean

#End Region

#Region "Constructor"

    Public Sub New(ByVal crCommonFieldFormat As ISCRCommonFieldFormat)

        With crCommonFieldFormat
            _ConditionFormulas = ConditionalFormulaHelper.getCommonFieldFormatConditionalFormula(.ConditionFormulas)
            ' Both switches are copied as they are, with no lookup step, unlike the formulas
            ' above.
            _EnableSuppressIfDuplicated = .EnableSuppressIfDuplicated
            _EnableSystemDefault = .EnableSystemDefault
        End With

    End Sub


#End Region

#Region "Properties"

    Public ReadOnly Property ConditionFormulas() As List(Of RMConditionalFormula)
        Get
            Return _ConditionFormulas
        End Get
    End Property

    Public ReadOnly Property EnableSuppressIfDuplicated() As Boolean
        Get
            Return _EnableSuppressIfDuplicated
        End Get
    End Property

    Public ReadOnly Property EnableSystemDefault() As Boolean
        Get
            Return _EnableSystemDefault
        End Get
    End Property

    ''' <summary>
    ''' Booleans concatenate as "True" or "False", so the result reads like "Enable Suppress if
    ''' Duplicated = True, Enable System Default = False"; the condition formulas are not included.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "Enable Suppress if Duplicated = " & _EnableSuppressIfDuplicated & ", Enable System Default = " & _EnableSystemDefault
    End Function


#End Region

End Class
