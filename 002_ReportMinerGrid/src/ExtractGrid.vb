Imports System.ComponentModel

Public Class ExtractGrid
    Private gridRows As New List(Of GridRow)
    Private bindingRows As New BindingList(Of GridRow)
    Private rowLookup As New Hashtable
    Private processorThreads As New Hashtable

    'Add array of reports to grid
    Public Sub addReports(ByVal rptFileNames() As String)
        If rptFileNames Is Nothing OrElse rptFileNames.Length = 0 Then
            Exit Sub
        End If

        For i = 0 To rptFileNames.Length - 1
            addReport(rptFileNames(i))
        Next
    End Sub
    Public Sub addReports(ByVal rptFileNames As List(Of String))
        If rptFileNames Is Nothing OrElse rptFileNames.Count = 0 Then
            Exit Sub
        End If

        For Each rptName In rptFileNames
            addReport(rptName)
        Next
    End Sub
    Public Sub addReport(ByVal rptFileName As String)
        Dim aRptRow As New GridRow
        aRptRow.isSelected = True
        aRptRow.status = "Not Processed"
        aRptRow.rptType = "Local"
        ' Setting the path also derives rptFileName, so a Nothing path throws here.
        aRptRow.rptFullPathFileName = rptFileName
        aRptRow.ParentGrid = Me

        ' The data source is bound only when the first row arrives. After clearRpts empties the
        ' list, the next add binds it again.
        If bindingRows.Count = 0 Then
            DataGridView1.DataSource = bindingRows
        End If

        bindingRows.Add(aRptRow)
        ' File names are Hashtable keys; a name added again points its key at the newer row, so
        ' every row still reaches all three collections.
        rowLookup(rptFileName) = aRptRow
        gridRows.Add(aRptRow)

    End Sub
    'Add managed report(s)
    Public Sub addManagedReports(ByVal rptFileNames() As String)
        If rptFileNames Is Nothing OrElse rptFileNames.Length = 0 Then
            Exit Sub
        End If

        For i = 0 To rptFileNames.Length - 1
            addManagedReport(rptFileNames(i))
        Next
    End Sub
    Public Sub addManagedReport(ByVal rptFileName As String)
        Dim aRptRow As New GridRow
        aRptRow.isSelected = True
        aRptRow.status = "Not Processed"
        aRptRow.rptType = "Managed"
        aRptRow.rptFullPathFileName = rptFileName
        aRptRow.ParentGrid = Me

        If bindingRows.Count = 0 Then
            DataGridView1.DataSource = bindingRows
        End If

        bindingRows.Add(aRptRow)
        rowLookup(rptFileName) = aRptRow
        gridRows.Add(aRptRow)
    End Sub
    'Returns the reports listed in the grid
    Public ReadOnly Property rows() As List(Of GridRow)
        Get
            Return gridRows
        End Get
    End Property
    'Refreshes the data grid
    Public Sub updateRpt()
        DataGridView1.Refresh()
    End Sub
    'Clears all reports from the grid
    Public Sub clearRpts()
        ' All three collections must be cleared together, because rows are added to all three at
        ' once.
        bindingRows.Clear()
        gridRows.Clear()
        rowLookup.Clear()
    End Sub
    Private Sub ReportMinerGrid_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Only the Report column is stretched, and only when the control is wider than 660. For
        ' example, a width of 800 gives 800 - 405 = 395.
        If Me.Size.Width > 660 Then
            DataGridView1.Columns(3).Width = Me.Size.Width - (360 + 45)
        End If
    End Sub

    ''' <summary>
    ''' Columns 0, 4 and 5 are the Select, Word and Text columns by position, so moving a column in
    ''' the designer changes which action runs. The row index is used against gridRows, which holds
    ''' rows in the same order as bindingRows.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        ' The Select column is read-only, so the grid does not toggle it itself. This branch flips
        ' the row's flag instead.
        If e.ColumnIndex = 0 Then
            If gridRows.Item(e.RowIndex).isSelected Then
                gridRows.Item(e.RowIndex).isSelected = False
            Else
                gridRows.Item(e.RowIndex).isSelected = True
            End If
        ElseIf e.ColumnIndex = 4 Then
            Console.WriteLine("Clicked the word doc")
            ' Opens the full path that addOutputFile recorded, not the file name shown in the link
            ' cell.
            Process.Start(gridRows.Item(e.RowIndex).WordOutputFullPath())
        ElseIf e.ColumnIndex = 5 Then
            Console.WriteLine("Clicked the rmd file")
            Process.Start(gridRows.Item(e.RowIndex).RmdOutputFullPath())

        End If
    End Sub
End Class

''' <summary>
''' The property names below are bound to the grid columns through their DataPropertyName strings,
''' so renaming one breaks its column.
''' </summary>
Public Class GridRow
    Private _isSelected As Boolean
    Private _status As String
    Private _rptType As String
    Private _rptFullPathFileName As String
    Private _rptFileName As String
    Private _wordOutputLink As String
    Private _wordOutputFullPath As String
    Private _rmdOutputLink As String
    Private _rmdOutputFullPath As String
    Private _parentGrid As ExtractGrid
    ''' <summary>
    ''' These are Shared, so one processor thread and one processor serve every row in every grid.
    ''' </summary>
    Private Shared _processorThread As System.Threading.Thread
    Private Shared _reportProcessor As ReportProcessor = Nothing

    'Processes the output file path determining the word and rmd output file from the supplied file path
    Public Sub addOutputFile(ByVal outputFile As String)
        ' Only names ending exactly in ".doc" or ".rmd" are kept. Any other file is ignored, but
        ' the grid is still refreshed.
        If outputFile.EndsWith(".doc") Then
            _wordOutputFullPath = outputFile
            ' The link text is the part after the last backslash or slash, so "C:\out\a.doc" gives
            ' "a.doc". A path with neither is kept whole, because -1 + 1 = 0.
            _wordOutputLink = outputFile.Substring(outputFile.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        End If
        If outputFile.EndsWith(".rmd") Then
            _rmdOutputFullPath = outputFile
            _rmdOutputLink = outputFile.Substring(outputFile.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        End If

        ParentGrid.updateRpt()
    End Sub
    'Starts the report processor thread that shows this row as processing until doneProcessing
    Public Sub setProcessing()
        _reportProcessor = New ReportProcessor(Me, _parentGrid, System.Threading.Thread.CurrentThread)
        _processorThread = New System.Threading.Thread(AddressOf _reportProcessor.setReportProcessing)
        _processorThread.IsBackground = True
        _processorThread.Start()
    End Sub
    'Returns true while a report processor is active
    Public Function isProcessing() As Boolean
        Return Not _reportProcessor Is Nothing
    End Function
    'called by Extract, on the grid's own thread, when the row's processing ends
    Public Sub doneProcessing(ByVal status As String)
        ' Clearing ShouldContinue alone is not enough, because the loop checks it only once every
        ' four updates, about 2 seconds. The interrupt wakes the sleeping thread. Its exception is
        ' swallowed inside the loop, which then sees the flag and exits; the join waits for that,
        ' so the thread cannot overwrite the status set below.
        If Not _processorThread Is Nothing And Not _reportProcessor Is Nothing Then
            _reportProcessor.ShouldContinue = False
            _processorThread.Interrupt()
            _processorThread.Join()
            _reportProcessor = Nothing
            _processorThread = Nothing
        End If

        _status = status
        _parentGrid.Refresh()
    End Sub
    'Represents if the report should be processed (extracted)
    Public Property isSelected() As Boolean
        Get
            Return _isSelected
        End Get
        Set(ByVal value As Boolean)
            _isSelected = value
        End Set
    End Property
    'Represents the status of the report processing
    Public Property status() As String
        Get
            Return _status
        End Get
        Set(ByVal value As String)
            _status = value
        End Set
    End Property
    'Represents the type of report this is.  Enumeration but stored as a string
    Public Property rptType() As String
        Get
            Return _rptType
        End Get
        Set(ByVal value As String)
            _rptType = value
        End Set
    End Property
    'Just the filename
    Public ReadOnly Property rptFileName() As String
        Get
            Return _rptFileName
        End Get
    End Property
    'The full path of the rpt file name
    Public Property rptFullPathFileName() As String
        Get
            Return _rptFullPathFileName
        End Get
        Set(ByVal value As String)
            _rptFullPathFileName = value
            ' For example, "C:\rpts\x.rpt" or "/rpts/x.rpt" gives "x.rpt".
            _rptFileName = _rptFullPathFileName.Substring(_rptFullPathFileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        End Set
    End Property
    'The output word document from extraction
    Public Property wordOutputLink() As String
        Get
            Return _wordOutputLink
        End Get
        Set(ByVal value As String)
            _wordOutputLink = value
        End Set
    End Property
    'The output rmd file from extraction
    Public Property rmdOutputLink() As String
        Get
            Return _rmdOutputLink
        End Get
        Set(ByVal value As String)
            _rmdOutputLink = value
        End Set
    End Property
    'Reference to the grid this row is displayed in
    Friend Property ParentGrid() As ExtractGrid
        Get
            Return _parentGrid
        End Get
        Set(ByVal value As ExtractGrid)
            _parentGrid = value
        End Set
    End Property
    'The full path and file name of the generated word document
    Friend ReadOnly Property WordOutputFullPath() As String
        Get
            Return _wordOutputFullPath
        End Get
    End Property
    'The full path and file name of the generated rmd file
    Friend ReadOnly Property RmdOutputFullPath() As String
        Get
            Return _rmdOutputFullPath
        End Get
    End Property
    'This class accepts updates from the grid gui thread then is called in a thread to update the grid view to reflect the current status
    Public Class ReportProcessor
        Private _updateRow As GridRow
        Private _shouldContinue As Boolean = True
        Private _parentGrid As ExtractGrid

        Public Sub New(ByVal updateRow As GridRow, ByVal parentGrid As ExtractGrid, ByVal rowThread As System.Threading.Thread)
            _updateRow = updateRow
            _parentGrid = parentGrid

        End Sub 'New
        'This needs to be set to false when the row completes processing
        Public Property ShouldContinue() As Boolean
            Get
                Return _shouldContinue
            End Get
            Set(ByVal value As Boolean)
                _shouldContinue = value
            End Set
        End Property
        'Loops until stopped, providing visual updates to a processing report row
        Friend Sub setReportProcessing()
            ' Each pass shows four states 500 ms apart, so the dots cycle every 2 seconds. Any
            ' exception, including a thread interrupt, is caught so that the loop goes back to
            ' checking _shouldContinue.
            While _shouldContinue
                Try
                    _updateRow.status = "Processing"
                    refreshParentGrid()
                    System.Threading.Thread.Sleep(500)

                    _updateRow.status = "Processing."
                    refreshParentGrid()
                    System.Threading.Thread.Sleep(500)

                    _updateRow.status = "Processing.."
                    refreshParentGrid()
                    System.Threading.Thread.Sleep(500)

                    _updateRow.status = "Processing..."
                    refreshParentGrid()
                    System.Threading.Thread.Sleep(500)

                Catch ex As Exception
                End Try

            End While
        End Sub
        'Tells the parent grid to update the gui, on the thread that owns it once it has a window
        Private Sub refreshParentGrid()
            If _parentGrid.InvokeRequired Then
                _parentGrid.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf _parentGrid.Refresh))
            Else
                _parentGrid.Refresh()
            End If
        End Sub
    End Class
End Class

Namespace My

    Partial Friend Class MyApplication
    End Class

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                   ' The handler is checked again inside the lock, so the Shutdown handler is
                   ' added only once even when threads race here.
                   If Not addedHandler Then
                        SyncLock addedHandlerLockObject
                            If Not addedHandler Then
                                AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                                addedHandler = True
                            End If
                        End SyncLock
                    End If
#End If
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace
