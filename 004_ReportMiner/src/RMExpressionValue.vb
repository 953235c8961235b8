''' <summary>
''' One SQL expression field of a report, as the database writer lists them.
''' </summary>
Public Class RMExpressionValue
End Class
