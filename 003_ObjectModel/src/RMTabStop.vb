' Holds a tab stop's alignment, translated to a string by LookupHelper, and its horizontal offset,
' both copied once from the Crystal Reports tab stop; ToString joins the two into one line.
Imports CrystalDecisions.ReportAppServer.ReportDefModel

Public Class RMTabStop
    Private _Alignment As String
    Private _ClassName As String
    Private _XOffset As Integer

    Public Sub New(ByVal crTabStop As ISCRTabStop)
        With crTabStop
            _Alignment = LookupHelper.getAlignmentType(.Alignment)
            _ClassName = .ClassName
            _XOffset = .XOffset
        End With
    End Sub

    Public Overrides Function ToString() As String
        Return "Alignment = " & _Alignment & ", XOffset = " & _XOffset
    End Function


#Region "public interface"

    Public ReadOnly Property Alignment() As String
        Get
            Return _Alignment
        End Get
    End Property
    Public ReadOnly Property XOffset() As Integer
        Get
            Return _XOffset
        End Get
    End Property

#End Region

End Class
