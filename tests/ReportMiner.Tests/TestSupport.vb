Imports System.IO
Imports System.Runtime.CompilerServices
Imports ReportMiner
Imports ReportMinerGrid
Imports Xunit

''' <summary>
''' What the tests share: the report definitions under tests/data, new empty folders, and a Process
''' as MainForm runs it.
''' </summary>
Module TestSupport

    Function DataFile(ByVal name As String, <CallerFilePath> Optional ByVal source As String = "") As String
        Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(source), "..", "data", name))
    End Function

    Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ' The definitions added to a grid and processed as MainForm hands its rows to Extract.extract;
    ' no message box may show.
    Function ProcessReports(ParamArray files() As String) As List(Of GridRow)
        Dim grid As New ExtractGrid
        grid.addReports(files.Select(Function(f) DataFile(f)).ToArray())
        Using boxes As New MessageBoxes
            Extract.extract(grid.rows)
            Assert.Empty(boxes.Texts)
        End Using
        Return grid.rows
    End Function
End Module
