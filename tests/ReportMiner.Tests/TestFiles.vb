Imports System.IO
Imports System.Runtime.CompilerServices

''' <summary>
''' The tests' files: the report definitions under tests/data, and new empty folders.
''' </summary>
Module TestFiles

    Function DataFile(ByVal name As String, <CallerFilePath> Optional ByVal source As String = "") As String
        Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(source), "..", "data", name))
    End Function

    Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function
End Module
