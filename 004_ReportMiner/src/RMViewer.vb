''' <summary>
''' Shows a report, set on crViewer's ReportSource, in a window of its own.
''' </summary>
Public Class RMViewer

End Class
