Option Compare Text
Imports ADODB
Imports System.IO
Imports log4net
Public Class RMdbHelper

    ''' <summary>
    ''' Shared by every method in the class; messages are written only when debug logging is enabled
    ''' for this type.
    ''' </summary>
    Private Shared log As ILog = LogManager.GetLogger(GetType(RMdbHelper))

    ''' <summary>
    ''' Builds one RMReportOwner per row from the name and ReportOwner_Id columns, in whatever order
    ''' the recordset returns them. An empty table gives an empty list, while any failure gives
    ''' Nothing, so callers must tell the two apart.
    ''' </summary>
    Public Shared Function getReportOwners(ByVal dbPath As String) As List(Of ObjectModel.RMReportOwner)

        Dim sqlCmd As ADODB.Command
        Dim conn As New ADODB.Connection()

        Dim retList As List(Of ObjectModel.RMReportOwner) = Nothing

        Try
            Try
                conn.Open(RMConfig.ConnectionString)

                sqlCmd = New ADODB.Command()
                sqlCmd.ActiveConnection = conn

                Dim sqlStmt As String = "select name, ReportOwner_Id from ReportOwner"
                sqlCmd.CommandText = sqlStmt

                Dim reader As New ADODB.Recordset()

                reader = sqlCmd.Execute()

                retList = New List(Of ObjectModel.RMReportOwner)
                Dim rptOwner As ObjectModel.RMReportOwner

                Dim name As String
                Dim id As Integer
                ' MoveNext at the end of each pass is what moves the reader toward EOF and ends
                ' the loop.
                While Not reader.EOF

                    name = reader.Fields("name").Value
                    id = reader.Fields("ReportOwner_Id").Value

                    rptOwner = New ObjectModel.RMReportOwner(name, id)
                    retList.Add(rptOwner)

                    reader.MoveNext()
                End While

            Catch ex As Exception
                MsgBox("Unable to retrieve ReportOwners" + vbNewLine + ex.ToString)

                If log.IsDebugEnabled Then
                    log.Debug("Unable to retrieve ReportOwner;" + ex.ToString)
                End If
                ' Discards any partly filled list so a failure never looks like a short result.
                retList = Nothing
            End Try
        Finally
            sqlCmd = Nothing
            ' Open can throw and leave the connection closed, so Close is called only when the
            ' connection is actually open.
            If conn.State <> ADODB.ObjectStateEnum.adStateClosed Then
                conn.Close()
            End If
            conn = Nothing
        End Try
        Return retList
    End Function

    ''' <summary>
    ''' Returns 0 once the delete statement runs and -1 if it throws. The affected row count is not
    ''' checked, so an id that matches no row still returns 0.
    ''' </summary>
    Public Shared Function deleteReportOwner(ByVal dbPath As String, ByVal rptOwnerId As Long)

        Dim sqlCmd As ADODB.Command
        Dim conn As New ADODB.Connection()

        Try
            Try
                conn.Open(RMConfig.ConnectionString)

                sqlCmd = New ADODB.Command()
                sqlCmd.ActiveConnection = conn

                Dim sqlStmt As String = "delete from ReportOwner where ReportOwner_Id = " & rptOwnerId
                sqlCmd.CommandText = sqlStmt

                sqlCmd.Execute()
                deleteReportOwner = 0
            Catch ex As Exception
                deleteReportOwner = -1
                MsgBox("Unable to delete Report Owner" + vbNewLine + ex.ToString)

                If log.IsDebugEnabled Then
                    log.Debug("Unable to delete Report Owner" & rptOwnerId & ";" + ex.ToString)
                End If
            End Try
        Finally
            sqlCmd = Nothing
            If conn.State <> ADODB.ObjectStateEnum.adStateClosed Then
                conn.Close()
            End If
            conn = Nothing
        End Try

        Return deleteReportOwner
    End Function

    ''' <summary>
    ''' Sets the name of the row whose id is rptOwner.ownerId, using the same 0 on success and -1 on
    ''' failure convention as deleteReportOwner.
    ''' </summary>
    Public Shared Function updateReportOwner(ByVal dbPath As String, rptOwner As ObjectModel.RMReportOwner)

        Dim sqlCmd As ADODB.Command
        Dim conn As New ADODB.Connection()
        Dim rsltReader As ADODB.Recordset

        Try
            Try
                conn.Open(RMConfig.ConnectionString)

                sqlCmd = New ADODB.Command()
                sqlCmd.ActiveConnection = conn

                Dim sqlStmt As String = "update ReportOwner set name = ? where ReportOwner_Id = " & rptOwner.ownerId
                sqlCmd.CommandText = sqlStmt

                ' A Nothing name is sent as an empty string. The parameter size is the name length
                ' but at least 1, so "Sales" gives size 5 and "" gives size 1 rather than 0.
                Dim ownerNameValue As String = If(rptOwner.ownerName, "")
                sqlCmd.Parameters.Append(sqlCmd.CreateParameter("name", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(ownerNameValue.Length, 1), ownerNameValue))

                sqlCmd.Execute()
                updateReportOwner = 0
            Catch ex As Exception
                updateReportOwner = -1
                MsgBox("Unable to update ReportOwner" + vbNewLine + ex.ToString)

                If log.IsDebugEnabled Then
                    log.Debug("Unable to update ReportOwner" & rptOwner.ownerId & ";" + ex.ToString)
                End If
            End Try
        Finally
            rsltReader = Nothing
            sqlCmd = Nothing
            If conn.State <> ADODB.ObjectStateEnum.adStateClosed Then
                conn.Close()
            End If
            conn = Nothing
        End Try

        Return updateReportOwner

    End Function

    ''' <summary>
    ''' Looks for an existing row with the same name first and runs the insert only when none is
    ''' found. Returns 0 after a successful insert and -1 when an exception is caught.
    ''' </summary>
    Public Shared Function addReportOwner(ByVal dbPath As String, ByVal OwnerName As String) As String

        Dim sqlCmd As ADODB.Command
        Dim conn As New ADODB.Connection()

        Dim rsltReader As ADODB.Recordset

        Try
            Try
                conn.Open(RMConfig.ConnectionString)

                sqlCmd = New ADODB.Command()
                sqlCmd.ActiveConnection = conn

                Dim sqlStmt As String = "select * from ReportOwner where name = ?"

                sqlCmd.CommandText = sqlStmt

                ' The name parameter is used by both the select and the insert statement.
                Dim ownerNameValue As String = If(OwnerName, "")
                sqlCmd.Parameters.Append(sqlCmd.CreateParameter("name", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(ownerNameValue.Length, 1), ownerNameValue))

                rsltReader = sqlCmd.Execute()

                ' A matching row means the name already exists, so the insert is skipped; the
                ' Finally block still closes the connection on this early exit.
                If Not rsltReader.EOF Then
                    addReportOwner = "Could not add Report Owner to database: Report Owner already exists."
                    Return -1
                End If

                sqlStmt = "insert into ReportOwner (name) values (?)"

                sqlCmd.CommandText = sqlStmt

                sqlCmd.Execute()

                ' Reached only after both the lookup and the insert have run without error.
                addReportOwner = 0
            Catch ex As Exception

                addReportOwner = -1
                MsgBox("Unable to add ReportOwner" + vbNewLine + ex.ToString)

                If log.IsDebugEnabled Then
                    log.Debug("Unable to add ReportOwner" + OwnerName + ";" + ex.ToString)
                End If

            End Try
        Finally
            rsltReader = Nothing
            sqlCmd = Nothing
            If conn.State <> ADODB.ObjectStateEnum.adStateClosed Then
                conn.Close()
            End If
            conn = Nothing

        End Try

        Return addReportOwner

    End Function
End Class

Public Class RMFileHelper
    ''' <summary>
    ''' Visits directories depth-first from initial and returns the full path of each matching file.
    ''' A directory's own files are added before its subdirectories are pushed, and the last
    ''' subdirectory pushed is the next one processed.
    ''' </summary>
    Public Shared Function GetFilesRecursive(initial As String) As List(Of [String])
        ' This list stores the results.
        Dim result As New List(Of [String])()
        ' This stack stores the directories to process.
        Dim stack As New Stack(Of [String])()
        ' Add the initial directory
        stack.Push(initial)
        ' Continue processing for each stacked directory
        While stack.Count > 0
            ' Get top directory string
            Dim dir As String = stack.Pop()
            ' Any error on one directory, such as denied access, skips only that directory and the
            ' walk goes on. An unreadable initial path gives an empty list.
            Try
                ' Add all immediate file paths
                result.AddRange(Directory.GetFiles(dir, "*.rpt"))

                Dim directoryName As String
                For Each directoryName In Directory.GetDirectories(dir)
                    stack.Push(directoryName)
                Next
            Catch
            End Try
        End While
        ' Return the list
        Return result

    End Function
End Class
