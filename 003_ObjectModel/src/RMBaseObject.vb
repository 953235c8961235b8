''' <summary>
''' Checks that a string is neither Nothing nor empty.
''' </summary>
Public Class RMBaseObject

    Public Function hasValue(ByVal value As String) As Boolean
        If value IsNot Nothing And value <> "" Then
            Return True
        End If

        Return False
    End Function

End Class
