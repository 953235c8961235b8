''' <summary>
''' One conditional formula of a format: the label of the property it sets and its formula text.
''' </summary>
Public Class RMConditionalFormula
    Private _prop As String
    Private _formula As String

    Public Sub New(ByVal prop As String, ByVal formula As String)
        _prop = prop
        _formula = formula
    End Sub

    Public ReadOnly Property prop As String
        Get
            Return _prop
        End Get
    End Property

    Public ReadOnly Property formula As String
        Get
            Return _formula
        End Get
    End Property
End Class
