' Reads a report element's conditional formulas by numeric slot and turns each non-empty one into
' an RMConditionalFormula that pairs a readable property label with the formula text. The two
' public functions each build a new list and fill it by calling the shared private helper once per
' slot, so only slots with text appear. The list order follows the order of those calls, not the
' slot numbers.
Option Compare Text

Imports CrystalDecisions.ReportAppServer.ReportDefModel
Imports ObjectModel

Public Class ConditionalFormulaHelper

    ''' <summary>
    ''' A formula counts as empty when the object is Nothing, its Text is Nothing, or its Text is
    ''' the empty string; whitespace-only text is kept.
    ''' </summary>
    Private Shared Function isEmpty(ByVal condFormula As ISCRConditionFormula) As Boolean
        If Nothing Is condFormula OrElse condFormula.Text Is Nothing OrElse condFormula.Text.Equals("") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks up the formula at index formulaType and appends it to the caller's list only when it
    ''' has text, so a caller's result can hold anywhere from zero to all of the requested slots.
    ''' </summary>
    Private Shared Sub getConditionalFormula(ByVal formulaProperty As String, ByVal condFormulas As ISCRConditionFormulas, ByRef rmCondFormulas As List(Of RMConditionalFormula), ByVal formulaType As Integer)

        Dim cFrmla As ISCRConditionFormula = condFormulas.formula(formulaType)
        If Not isEmpty(cFrmla) Then
            rmCondFormulas.Add(New RMConditionalFormula(formulaProperty, cFrmla.Text))
        End If

    End Sub

    Public Shared Function getPageMarginConditionalFormulas(ByVal condFormulas As ISCRConditionFormulas) As List(Of RMConditionalFormula)
        'crmf_Top_Margin = 0        crmf_Bottom_Margin = 1      crmf_Left_Margin = 2
        'crmf_Right_Margin = 3
        Dim condFormula As New List(Of RMConditionalFormula)

        ' Output order is Top, Bottom, Left, Right; for example, if only slots 1 and 3 have text,
        ' the list is [Bottom Margin, Right Margin].
        getConditionalFormula("Top Margin", condFormulas, condFormula, 0)
        getConditionalFormula("Bottom Margin", condFormulas, condFormula, 1)
        getConditionalFormula("Left Margin", condFormulas, condFormula, 2)
        getConditionalFormula("Right Margin", condFormulas, condFormula, 3)
        Return condFormula

    End Function

    'crmf_Suppress = 0                          crmf_Print_At_Bottom_Of_Page = 1
    'crmf_New_Page_After = 2                    crmf_New_Page_Before = 3
    'crmf_Keep_Together = 4                     crmf_Suppress_If_Blank = 5
    'crmf_Reset_Page_Number_After = 6           crmf_Underlay_Section = 7
    'crmf_Background_Color = 8                  crmf_Hide_for_Drill_Down = 9
    'crmf_Group_Number_Per_Page = 10            crmf_Record_Number_Per_Page = 11
    'crmf_Clamp_Page_Footer = 12
    Public Shared Function getSectionAreaConditionalFormulas(ByVal condFormulas As ISCRConditionFormulas) As List(Of RMConditionalFormula)
        Dim condFormula As New List(Of RMConditionalFormula)

        ' The first eleven calls run in alphabetical label order and the last two follow; for
        ' example, if only slots 0 and 8 have text, the list is [Background Color, Suppress].
        getConditionalFormula("Background Color", condFormulas, condFormula, 8)
        getConditionalFormula("Clamp Page Footer", condFormulas, condFormula, 12)
        getConditionalFormula("Hide for Drill Down", condFormulas, condFormula, 9)
        getConditionalFormula("Keep Together", condFormulas, condFormula, 4)
        getConditionalFormula("New Page After", condFormulas, condFormula, 2)
        getConditionalFormula("New Page Before", condFormulas, condFormula, 3)
        getConditionalFormula("Print At Bottom Of Page", condFormulas, condFormula, 1)
        getConditionalFormula("Reset Page Number After", condFormulas, condFormula, 6)
        getConditionalFormula("Suppress", condFormulas, condFormula, 0)
        getConditionalFormula("Suppress if Blank", condFormulas, condFormula, 5)
        getConditionalFormula("Underlay Section", condFormulas, condFormula, 7)
        getConditionalFormula("Group Number Per Page", condFormulas, condFormula, 10)
        getConditionalFormula("Record Number Per Page", condFormulas, condFormula, 11)
        Return condFormula

    End Function

End Class
