Imports CrystalDecisions.ReportAppServer.DataDefModel

''' <summary>
''' One value of a parameter, kept as its display text in US English, as the values string is.
''' </summary>
Public Class RMValue
    Private _displayText As String

    Public Sub New(ByVal crValue As ISCRValue)
        _displayText = crValue.DisplayText(CeLocale.ceLocaleEnglishUS)
    End Sub

    Public Overrides Function ToString() As String
        Return _displayText
    End Function
End Class

Public Class RMValueGenerator
    ''' <summary>
    ''' One RMValue per value, in order. Nothing gives an empty list.
    ''' </summary>
    Public Shared Function GetRMValues(ByVal values As Values) As List(Of RMValue)
        Dim result As New List(Of RMValue)
        If values Is Nothing Then Return result

        For i As Integer = 0 To values.Count - 1
            result.Add(New RMValue(values(i)))
        Next
        Return result
    End Function
End Class

''' <summary>
''' A parameter's bound (its minimum or maximum); ToString gives the value.
''' </summary>
Public Class RMParamFieldDiscreteValue
    Private _value As Object

    Public Sub New(ByVal crValue As ISCRParameterFieldDiscreteValue)
        _value = crValue.Value
    End Sub

    Public Overrides Function ToString() As String
        Return CStr(_value)
    End Function
End Class
