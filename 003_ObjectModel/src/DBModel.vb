' Builds a read-only model of a Crystal Reports document's data sources, tables, fields, table
' links and export settings from Report Application Server objects. RMDBFactory.getRMDBServers
' walks the controller's server names, finds each one's connection info, and builds an RMDBServer
' holding flattened connection property strings and an RMDatabase of the tables that share that
' connection info. Each RMTable gets its RMDBField objects from the parent RMReport's getField, so
' that report must be able to resolve fields before servers are built. RMTableLinkFactory copies
' every table link into an RMTableLink. The RMExportFormat subclasses copy export options once,
' turning enum values into strings through LookupHelper and widths through Converter.toInches.
Imports System.Collections.Generic
Imports CrystalDecisions.ReportAppServer.Controllers
Imports CrystalDecisions.ReportAppServer.DataDefModel
Imports CrystalDecisions.ReportAppServer.ReportDefModel
''' <summary>
''' Contains RMDBServer objects along with factory methods to create them when given, for instance,  a ISCRDatabaseController
''' </summary>
Public Class RMDBFactory
    ''' <summary>
    ''' Static method that creates and returns a List(Of RMDBServer) containing those defined on the given
    ''' RPT file.
    ''' </summary>
    Public Shared Function getRMDBServers(ByVal dbController As ISCRDatabaseController, ByVal parentRpt As RMReport) As List(Of RMDBServer)
        Dim connInfo As ConnectionInfo
        Dim serverCount As Integer

        Dim svrName As String

        Dim result As New List(Of RMDBServer)

        ' The count is read once, but each iteration calls GetServerNames again and indexes into
        ' it, so the loop relies on the server list staying the same while it runs; with zero
        ' servers the loop body never runs and an empty list is returned.
        serverCount = dbController.GetServerNames().Count

        For i As Integer = 0 To serverCount - 1
            svrName = dbController.GetServerNames()(i)
            ' The connection info found here for the server name is the key that getTablesForDB
            ' later compares each table against, so it decides which tables end up under this
            ' server.
            connInfo = dbController.FindConnectionInfoByDBServerName(svrName)
            ' Every server receives the same dbController.Database; only the per-table
            ' connection-info match in getTablesForDB separates one server's tables from
            ' another's.
            result.Add(createRMDBServer(svrName, connInfo, dbController.Database, parentRpt))
        Next

        Return result
    End Function

    ''' <summary>
    ''' Private method that creates and returns a new RMDBServer from the given parameters.
    ''' </summary>
    ''' <param name="serverName">The fully qualified name of the DB server.</param>
    ''' <param name="connInfo">An ISCRConnectionInfo object that represents the connection info for the 
    ''' database to which the database server points.</param>
    ''' <param name="db">The ISCRDatabase that represents the tables in our database.</param>
    Private Shared Function createRMDBServer(ByVal serverName As String, ByVal connInfo As ISCRConnectionInfo, _
                                             ByVal db As ISCRDatabase, ByVal parentRpt As RMReport) As RMDBServer
        'start by creating the properties property...
        Return New RMDBServer(serverName, getConnectionProps(connInfo), _
                              New RMDatabase(LookupHelper.getConnectionInfoKind(connInfo.Kind), getTablesForDB(db, connInfo, parentRpt)))
    End Function

    ''' <summary>
    ''' gets connection properties from a ConnectionInfo object
    ''' </summary>
    ''' <param name="connInfo">
    ''' The connInfo Ref/OLE DB Property Bag from which we'll get the connection properties. There be Dragons 
    ''' here...
    ''' </param>
    Private Shared Function getConnectionProps(ByVal connInfo As ISCRConnectionInfo) As List(Of String)
        Dim bag As ISCRPropertyBag
        ' Each entry is a display string of the form "name = value", and the list is handed
        ' unchanged to RMDBServer, where connectionString joins the entries.
        Dim propNames As List(Of String) = New List(Of String)
        Dim propName As String, redPropName As String
        With connInfo
            ' Attributes is walked by index through PropertyIDs, and each ID is then used as the
            ' key to read that attribute's value.
            For i As Integer = 0 To .Attributes.Count - 1
                propName = .Attributes.PropertyIDs(i)

                ' Replace changes every "QE_" in the name, not only the leading one; for example
                ' "QE_ServerDescription" becomes "Query Engine ServerDescription".
                If propName.StartsWith("QE_") Then
                    redPropName = propName.Replace("QE_", "Query Engine ")
                Else
                    redPropName = propName
                End If

                ' Attributes with a string value give one entry, attributes holding a nested
                ' property bag give one entry per inner property, and values of any other type are
                ' skipped.
                If TypeOf (.Attributes(propName)) Is String Then
                    propNames.Add(redPropName + " = " & .Attributes(propName))
                ElseIf TypeOf .Attributes(propName) Is ISCRPropertyBag Then
                    ' Entries from the nested bag use only the inner property IDs; the outer
                    ' attribute name and its "QE_" rewriting are not applied to them.
                    bag = CType(.Attributes(propName), ISCRPropertyBag)
                    For j As Integer = 0 To bag.Count - 1
                        propName = bag.PropertyIDs(j)
                        ' propName is reused for the inner ID, and the & operator converts the
                        ' inner value to a string whatever its type.
                        propNames.Add(propName + " = " & bag.Item(propName))
                    Next
                End If

            Next
        End With
        Return propNames
    End Function


    ''' <summary>
    ''' Returns a List of tables for the given ISCRDatabase.
    ''' </summary>
    ''' <param name="database">The ISCRDatabase object from which we'll retrieve table information</param>
    ''' <param name="connInfo">The ISCRConnectionInfo object for the DB we're examining.</param>
    Private Shared Function getTablesForDB(ByVal database As ISCRDatabase, ByVal connInfo As ISCRConnectionInfo, _
                                           ByVal parentRpt As RMReport) As List(Of RMTable)
        Dim tables As New List(Of RMTable)
        Dim newTable As RMTable
        Dim tbl As ISCRTable

        ' A missing database or one without tables yields an empty list, so the server still gets
        ' an RMDatabase, just with no tables.
        If database Is Nothing OrElse database.Tables.Count = 0 Then Return tables

        For i As Integer = 0 To database.Tables.Count - 1
            ' Every table in the database is checked again for each server, and a table is kept
            ' only when its ConnectionInfo Equals the one found by server name.
            tbl = database.Tables(i)
            'The Xtreme Developers' Guide to the Crystal Reports .NET SDK (vol. 1), pg. 224-5 for gotcha with SQL 
            'Commands
            If tbl.ConnectionInfo.Equals(connInfo) Then
                ' Only the tables whose connection info equals this server's are kept.
                newTable = New RMTable(tbl.Name, tbl.Alias, tbl.Description, tbl.DataFields, parentRpt)
                ' The new RMTable resolves its fields through parentRpt as soon as it is
                ' constructed, before it is added here.
                tables.Add(newTable)
            End If
        Next
        Return tables
    End Function
End Class

''' <summary>
''' Collates the various database tables underneath the Reporting Objects database server
''' </summary>
Public Class RMDatabase
    Dim _kind As String
    ''' <summary>
    ''' The initial empty list is replaced by whatever the constructor receives, so passing Nothing
    ''' leaves tables returning Nothing.
    ''' </summary>
    Dim _tables As List(Of RMTable) = New List(Of RMTable)

    Public Sub New(ByVal kind As String, ByVal tables As List(Of RMTable))
        _kind = kind
        _tables = tables
    End Sub


    Public ReadOnly Property kind() As String
        Get
            Return _kind
        End Get
    End Property

    Public ReadOnly Property tables() As List(Of RMTable)
        Get
            ' Callers get the stored list itself, so adding to or removing from it changes this
            ' database's tables.
            Return _tables
        End Get
    End Property
End Class



''' <summary>
''' Stores information about a database server and fields for use in the Reporting Objects section.
''' </summary>
Public Class RMDBServer
    ''' <summary>
    ''' Set only for ".xml" or ".xsd" server names that contain a "/" after the first character;
    ''' otherwise it stays Nothing.
    ''' </summary>
    Dim _displayName As String
    Dim _serverName As String
    Dim _connProps As List(Of String) = New List(Of String)
    Dim _database As RMDatabase

    Public Sub New(ByVal serverName As String, ByVal props As List(Of String), ByVal database As RMDatabase)
        _serverName = serverName
        ' Example: "C:/data/orders.xml" has its last "/" at index 7 and length 18, so Substring(8,
        ' 18 - 7 - 1) gives "orders.xml"; EndsWith is case-sensitive here, so ".XML" names get no
        ' display name.
        If _serverName.EndsWith(".xml") Or _serverName.EndsWith(".xsd") Then
            Dim intPos As Integer = _serverName.LastIndexOf("/")
            ' A name with no "/" gives -1 and one whose only "/" is at index 0 gives 0, and in
            ' both cases the display name is left unset.
            If intPos > 0 Then
                _displayName = _serverName.Substring(intPos + 1, Len(_serverName) - intPos - 1)
            End If
        End If

        ' The list is stored as passed; connectionString reads from it later.
        _connProps = props
        _database = database
    End Sub

    Public ReadOnly Property serverName() As String
        Get
            Return _serverName
        End Get
    End Property

    Public ReadOnly Property database() As RMDatabase
        Get
            Return _database
        End Get
    End Property

    Public ReadOnly Property connProps() As List(Of String)
        Get
            Return _connProps
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            Return _displayName
        End Get
    End Property

    Public ReadOnly Property connectionString() As String
        Get
            Dim result As String = ""

            ' Every property is prefixed with ", ", so the string always starts with two extra
            ' characters when any property exists.
            For Each prop As String In _connProps
                result = result + ", " + prop
            Next

            If result <> "" Then

                ' Example: entries "A = 1" and "B = 2" build ", A = 1, B = 2", and dropping the
                ' first two characters gives "A = 1, B = 2"; an empty list returns "".
                result = Right(result, Len(result) - 2)
            End If

            Return result

        End Get
    End Property
End Class

''' <summary>
''' RMTable encapsulates crystal's ISCRTable class
''' </summary>
Public Class RMTable
    Dim _name As String
    Dim _tableAlias As String
    Dim _description As String
    Dim _fields As List(Of RMDBField) = New List(Of RMDBField)

    Public Sub New(ByVal name As String, ByVal tableAlias As String, ByVal description As String, ByVal dbFields As ISCRFields, _
                   ByVal parentRpt As RMReport)
        _name = name
        _tableAlias = tableAlias
        _description = description
        ' dbFields must be a Fields instance or Nothing: CType throws InvalidCastException for any
        ' other ISCRFields implementation, while Nothing reaches getTableColumns and gives an
        ' empty list.
        _fields = getTableColumns(CType(dbFields, Fields), parentRpt)
    End Sub

    Private Function getTableColumns(ByVal tableColumns As Fields, ByVal parentRpt As RMReport) As List(Of RMDBField)
        Dim result As List(Of RMDBField) = New List(Of RMDBField)
        Dim column As ISCRField
        ' Nothing or an empty collection gives an empty list, so fields never returns Nothing for
        ' a constructed table.
        If tableColumns Is Nothing OrElse tableColumns.Count = 0 Then Return result

        For i As Integer = 0 To tableColumns.Count - 1
            column = tableColumns.Item(i)
            ' The RMDBField stored for each column is whatever parentRpt.getField returns for it,
            ' so the table's fields come from the report's field model in column order.
            result.Add(parentRpt.getField(column))
        Next

        Return result
    End Function

    Public ReadOnly Property fields() As List(Of RMDBField)
        Get
            Return _fields
        End Get
    End Property

    Public ReadOnly Property description() As String
        Get
            Return _description
        End Get
    End Property

    Public ReadOnly Property name() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property tableAlias() As String
        Get
            Return _tableAlias
        End Get
    End Property

End Class


''' <summary>
''' Used to contain lists of fields that are linked: the source table and its fields, the target table
''' and its fields, and the join type of the link.
''' </summary>
Public Class RMTableLink
    Dim _sourceTable As String
    Dim _sourceFields As List(Of String) = New List(Of String)
    Dim _targetTable As String
    Dim _targetFields As List(Of String) = New List(Of String)
    Dim _joinType As String

    Public Sub New(ByVal link As ISCRTableLink)
        With link
            ' The join type is kept as the string LookupHelper.getJoinType gives for the enum, not
            ' as the enum value.
            _joinType = LookupHelper.getJoinType(.JoinType)

            For i As Integer = 0 To .SourceFieldNames.Count - 1
                _sourceFields.Add(.SourceFieldNames(i))
            Next

            ' Links refer to tables by alias, not by table name, and the fully qualified field
            ' strings below use these aliases.
            _sourceTable = .SourceTableAlias

            For i As Integer = 0 To .TargetFieldNames.Count - 1
                _targetFields.Add(.TargetFieldNames(i))
            Next

            _targetTable = .TargetTableAlias

        End With
    End Sub

    Public Function getFullyQualifiedSourceFields() As String

        Dim res As String = ""

        For i As Integer = 0 To _sourceFields.Count - 1
            ' Example: alias "Orders" with fields "ID" and "CustID" builds "Orders.ID,
            ' Orders.CustID, ", and cutting at the last comma gives "Orders.ID, Orders.CustID".
            res = res + _sourceTable + "." + _sourceFields(i) + ", "
        Next

        ' Need to remove extra comma from last one

        Return res.Substring(0, res.LastIndexOf(","))

    End Function

    ''' <summary>
    ''' Works like getFullyQualifiedSourceFields; with no target fields, LastIndexOf returns -1 and
    ''' Substring(0, -1) throws ArgumentOutOfRangeException, and the source version behaves the same
    ''' way with no source fields.
    ''' </summary>
    Public Function getFullyQualifiedTargetFields() As String

        Dim res As String = ""

        For i As Integer = 0 To _targetFields.Count - 1
            res = res + _targetTable + "." + _targetFields(i) + ", "
        Next

        ' Need to remove extra comma from last one

        Return res.Substring(0, res.LastIndexOf(","))

    End Function


    Public ReadOnly Property joinType() As String
        Get
            Return _joinType
        End Get
    End Property

    Public ReadOnly Property sourceFields() As List(Of String)
        Get
            Return _sourceFields
        End Get
    End Property

    Public ReadOnly Property sourceTable() As String
        Get
            Return _sourceTable
        End Get
    End Property

    Public ReadOnly Property targetFields() As List(Of String)
        Get
            Return _targetFields
        End Get
    End Property

    Public ReadOnly Property targetTable() As String
        Get
            Return _targetTable
        End Get
    End Property

End Class

''' <summary>
''' Factory for building table links
''' </summary>
Public Class RMTableLinkFactory

    Public Shared Function getRMTableLinks(ByVal database As ISCRDatabase) As List(Of RMTableLink)
        Dim result As List(Of RMTableLink) = New List(Of RMTableLink)
        ' database must not be Nothing; one RMTableLink is created per link, in the order
        ' TableLinks lists them.
        For i As Integer = 0 To database.TableLinks.Count - 1
            result.Add(New RMTableLink(database.TableLinks(i)))
        Next
        Return result
    End Function

End Class

''' <summary>
''' Has no members of its own; it gives the export option classes below a common type.
''' </summary>
Public MustInherit Class RMExportFormat

End Class

''' <summary>
''' For CharSep export format information
''' </summary>
Public Class RMCharSepFormat

Inherits RMExportFormat

Dim _delimiter As String
Dim _exportMode As String
Dim _groupSectionsOption As String
Dim _reportSectionsOption As String
Dim _separator As String

''' <summary>
''' All values are read once from the options object, so later changes to charSep are not reflected
''' here.
''' </summary>
Public Sub New(ByVal charSep As CharacterSeparatedValuesExportFormatOptions)
    With charSep
        _delimiter = .Delimiter
        ' The export mode and both section options are stored as strings from LookupHelper, and
        ' group and report sections go through the same getExportSectionsOption lookup.
        _exportMode = LookupHelper.getExportMode(.ExportMode)
        _groupSectionsOption = LookupHelper.getExportSectionsOption(.GroupSectionsOption)
        _reportSectionsOption = LookupHelper.getExportSectionsOption(.ReportSectionsOption)
        ' Delimiter and separator are copied unchanged, with no check that they are set or differ.
        _separator = .Separator
    End With
End Sub

Public ReadOnly Property delimiter() As String
    Get
        Return _delimiter
    End Get
End Property

Public ReadOnly Property exportMode() As String
    Get
        Return _exportMode
    End Get
End Property

Public ReadOnly Property groupSectionsOption() As String
    Get
        Return _groupSectionsOption
    End Get
End Property

Public ReadOnly Property reportSectionsOption() As String
    Get
        Return _reportSectionsOption
    End Get
End Property

Public ReadOnly Property separator() As String
    Get
        Return _separator
    End Get
End Property
End Class

''' <summary>
''' For data-only Excel Export information
''' </summary>
Public Class RMDataOnlyExcelFormat
Inherits RMExportFormat

Dim _baseAreaGroupNumber As Integer
Dim _baseAreaType As String
Dim _constantColWidth As Double
Dim _exportImages As Boolean
Dim _exportObjectFormatting As Boolean
Dim _exportPageHeaderAndFooter As Boolean
Dim _maintainColumnAlignment As Boolean
Dim _maintainRelativeObjectPosition As Boolean
Dim _showGroupOutlines As Boolean
Dim _simplifyPageHeaders As Boolean
Dim _useConstantColWidth As Boolean
Dim _useWorksheetFunctionsForSummaries As Boolean

Public Sub New(ByVal excelDataFormat As DataOnlyExcelExportFormatOptions)
    With excelDataFormat
        ' The group number is kept as a raw Integer next to the area kind string from getAreaKind.
        _baseAreaGroupNumber = .BaseAreaGroupNumber
        _baseAreaType = LookupHelper.getAreaKind(.BaseAreaType)
        ' Kept in inches as a Double, as RMExcelFormat keeps it.
        _constantColWidth = Converter.toInches(.ConstantColWidth)
        ' The remaining Boolean options are copied as given and are not checked against each
        ' other, for example UseConstantColWidth against ConstantColWidth.
        _exportImages = .ExportImages
        _exportObjectFormatting = .ExportObjectFormatting
        _exportPageHeaderAndFooter = .ExportPageHeaderAndFooter
        _maintainColumnAlignment = .MaintainColumnAlignment
        _maintainRelativeObjectPosition = .MaintainRelativeObjectPosition
        _showGroupOutlines = .ShowGroupOutlines
        _simplifyPageHeaders = .SimplifyPageHeaders
        _useConstantColWidth = .UseConstantColWidth
        _useWorksheetFunctionsForSummaries = .UseWorksheetFunctionsForSummaries
    End With
End Sub

Public ReadOnly Property BaseAreaGroupNumber() As Integer
    Get
        Return _baseAreaGroupNumber
    End Get
End Property

Public ReadOnly Property BaseAreaType() As String
    Get
        Return _baseAreaType
    End Get
End Property

Public ReadOnly Property ConstantColWidth() As Double
    Get
        Return _constantColWidth
    End Get
End Property

Public ReadOnly Property ExportImages() As Boolean
    Get
        Return _exportImages
    End Get
End Property

Public ReadOnly Property ExportObjectFormatting() As Boolean
    Get
        Return _exportObjectFormatting
    End Get
End Property

Public ReadOnly Property ExportPageHeaderAndFooter() As Boolean
    Get
        Return _exportPageHeaderAndFooter
    End Get
End Property

Public ReadOnly Property MaintainColumnAlignment() As Boolean
    Get
        Return _maintainColumnAlignment
    End Get
End Property

Public ReadOnly Property MaintainRelativeObjectPosition() As Boolean
    Get
        Return _maintainRelativeObjectPosition
    End Get
End Property

Public ReadOnly Property ShowGroupOutlines() As Boolean
    Get
        Return _showGroupOutlines
    End Get
End Property

Public ReadOnly Property SimplifyPageHeaders() As Boolean
    Get
        Return _simplifyPageHeaders
    End Get
End Property

Public ReadOnly Property UseConstantColWidth() As Boolean
    Get
        Return _useConstantColWidth
    End Get
End Property

Public ReadOnly Property UseWorksheetFunctionsForSummaries() As Boolean
    Get
        Return _useWorksheetFunctionsForSummaries
    End Get
End Property

End Class

''' <summary>
''' Edit RTF export format information
''' </summary>
Public Class RMEditRTFFormat
Inherits RMExportFormat

Dim _startPageNum As Integer
Dim _endPageNum As Integer
Dim _insertPageBreaks As Boolean


Public Sub New(ByVal editRTFFormat As EditableRTFExportFormatOptions)
    With editRTFFormat
        ' The page range is copied as given, with no check that the start page comes before the
        ' end page.
        _startPageNum = .StartPageNumber
        _endPageNum = .EndPageNumber
        _insertPageBreaks = .InsertPageBreaks
    End With
End Sub

Public ReadOnly Property endPageNum() As Integer
    Get
        Return _endPageNum
    End Get
End Property

Public ReadOnly Property insertPageBreaks() As Boolean
    Get
        Return _insertPageBreaks
    End Get
End Property

Public ReadOnly Property startPageNum() As Integer
    Get
        Return _startPageNum
    End Get
End Property

End Class


''' <summary>
''' Represents Excel Formats 7 and Later export format information.
''' </summary>
Public Class RMExcelFormat
Inherits RMExportFormat

Dim _baseAreaGroupNumber As Integer
Dim _baseAreaType As String
Dim _constantColWidth As Double
Dim _convertDatesToStrings As Boolean
Dim _startPageNumber As Integer
Dim _endPageNumber As Integer
Dim _excelTabHasColumnHeadings As Boolean
Dim _exportPageAreaPairType As String
Dim _exportPageBreaks As Boolean
Dim _maintainRelativeObjectPosition As Boolean
Dim _showGridlines As Boolean
Dim _useConstantColWidth As Boolean

Public Sub New(ByVal excelFormat As ExcelExportFormatOptions)

    With excelFormat
        _baseAreaGroupNumber = .BaseAreaGroupNumber
        ' The base area uses getAreaKind, while the page area pair type further down uses
        ' getExportAreaKind, so the two strings come from different lookups.
        _baseAreaType = LookupHelper.getAreaKind(.BaseAreaType)
        ' Converted through Converter.toInches into a Double, the same way RMDataOnlyExcelFormat
        ' converts its width.
        _constantColWidth = Converter.toInches(.ConstantColWidth)
        _convertDatesToStrings = .ConvertDatesToStrings
        ' Each field is copied on its own, so the assignment order, such as the end page before
        ' the start page, does not affect the result.
        _endPageNumber = .EndPageNumber
        _excelTabHasColumnHeadings = .ExcelTabHasColumnHeadings
        _exportPageAreaPairType = LookupHelper.getExportAreaKind(.ExportPageAreaPairType)
        _exportPageBreaks = .ExportPageBreaks
        _maintainRelativeObjectPosition = .MaintainRelativeObjectPosition
        _showGridlines = .ShowGridlines
        _startPageNumber = .StartPageNumber
        ' No consistency check is made between UseConstantColWidth and the converted width; both
        ' are stored as they come.
        _useConstantColWidth = .UseConstantColWidth
    End With
End Sub

Public ReadOnly Property BaseAreaGroupNumber() As Integer
    Get
        Return _baseAreaGroupNumber
    End Get
End Property

Public ReadOnly Property BaseAreaType() As String
    Get
        Return _baseAreaType
    End Get
End Property

Public ReadOnly Property ConstantColWidth() As Double
    Get
        Return _constantColWidth
    End Get
End Property

Public ReadOnly Property ConvertDatesToStrings() As Boolean
    Get
        Return _convertDatesToStrings
    End Get
End Property

Public ReadOnly Property EndPageNumber() As Integer
    Get
        Return _endPageNumber
    End Get
End Property

Public ReadOnly Property ExcelTabHasColumnHeadings() As Boolean
    Get
        Return _excelTabHasColumnHeadings
    End Get
End Property

Public ReadOnly Property ExportPageAreaPairType() As String
    Get
        Return _exportPageAreaPairType
    End Get
End Property

Public ReadOnly Property ExportPageBreaks() As Boolean
    Get
        Return _exportPageBreaks
    End Get
End Property

Public ReadOnly Property MaintainRelativeObjectPosition() As Boolean
    Get
        Return _maintainRelativeObjectPosition
    End Get
End Property

Public ReadOnly Property ShowGridlines() As Boolean
    Get
        Return _showGridlines
    End Get
End Property

Public ReadOnly Property StartPageNumber() As Integer
    Get
        Return _startPageNumber
    End Get
End Property

Public ReadOnly Property UseConstantColWidth() As Boolean
    Get
        Return _useConstantColWidth
    End Get
End Property

End Class
