' Stand-in for ADODB, the ActiveX Data Objects library through which the program writes its
' Access (JET) database. Neither ADO nor JET can be had here, so this small replacement hands
' every statement to SQLite through Mono.Data.Sqlite: a JET or ACE connection string opens the
' SQLite file at its Data Source, and JetSql adapts the JET dialect of the given SQL on the way.
' It holds only the members the program calls, with ADO's values for the enum members used.
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace ADODB

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum DataTypeEnum
        adInteger = 3
        adDouble = 5
        adVarWChar = 202
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Enum CommandTypeEnum
        adCmdText = 1
    End Enum

    Public Enum ExecuteOptionEnum
        adExecuteNoRecords = 128
    End Enum

    Public Enum LockTypeEnum
        adLockBatchOptimistic = 4
    End Enum

    Public Enum CursorTypeEnum
        adOpenStatic = 3
    End Enum

    Public Enum CursorLocationEnum
        adUseClient = 3
    End Enum

    Public Class Connection
        Friend Db As SqliteConnection
        Private _connectionString As String = ""

        ''' <summary>The string last given to Open; empty before the first Open.</summary>
        Public ReadOnly Property ConnectionString() As String
            Get
                Return _connectionString
            End Get
        End Property

        Public ReadOnly Property State() As Integer
            Get
                Return If(Db Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        ''' <summary>
        ''' Keys of the string are read without regard to case. A JET or ACE provider opens the
        ''' SQLite file at Data Source, which must exist (as the .mdb must for JET); the path's
        ''' backslashes become slashes here, because MONO_IOMAP does not reach SQLite's own open.
        ''' </summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            Dim keys As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each pair As String In ConnectionString.Split(";"c)
                If pair.Contains("=") Then keys(pair.Substring(0, pair.IndexOf("=")).Trim()) = pair.Substring(pair.IndexOf("=") + 1).Trim()
            Next
            Dim provider As String = If(keys.ContainsKey("Provider"), keys("Provider"), "")
            If Not (provider.StartsWith("Microsoft.Jet.OLEDB", StringComparison.OrdinalIgnoreCase) OrElse provider.StartsWith("Microsoft.ACE.OLEDB", StringComparison.OrdinalIgnoreCase)) Then
                Throw New COMException("Provider cannot be found. It may not be properly installed.")
            End If
            Dim file As String = If(keys.ContainsKey("Data Source"), keys("Data Source"), "").Replace("\", "/")
            Dim cn As New SqliteConnection("Data Source=" & file & ";FailIfMissing=True")
            cn.Open()
            Using pragma As New SqliteCommand("PRAGMA foreign_keys=ON; PRAGMA busy_timeout=30000", cn)
                pragma.ExecuteNonQuery()
            End Using
            Db = cn
            _connectionString = ConnectionString
        End Sub

        Public Sub Close()
            If Db IsNot Nothing Then Db.Dispose()
            Db = Nothing
        End Sub
    End Class

    Public Class ConnectionClass : Inherits Connection
    End Class

    Public Class Command
        Public Property ActiveConnection() As Connection
        Public Property CommandText() As String = ""
        Public ReadOnly Property Parameters() As New Parameters

        Public Function CreateParameter(Optional ByVal Name As String = "", Optional ByVal Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional ByVal Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional ByVal Size As Integer = 0, Optional ByVal Value As Object = Nothing) As Parameter
            Return New Parameter With {.Value = Value}
        End Function

        ''' <summary>
        ''' Runs CommandText, with the appended parameters bound in order to its ? marks, and
        ''' returns every row it gives as a Recordset read to the end. RecordsAffected receives
        ''' the number of rows changed; Parameters and Options change nothing here.
        ''' </summary>
        Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional ByRef Parameters As Object = Nothing, Optional ByVal Options As Integer = -1) As Recordset
            If ActiveConnection Is Nothing OrElse ActiveConnection.Db Is Nothing Then
                Throw New COMException("Operation is not allowed when the object is closed.")
            End If
            Dim rs As New Recordset
            RecordsAffected = JetSql.Run(ActiveConnection.Db, CommandText, Me.Parameters.Items, rs)
            Return rs
        End Function
    End Class

    Public Class CommandClass : Inherits Command
    End Class

    Public Class Parameter
        Public Property Value() As Object
    End Class

    Public Class Parameters
        Friend ReadOnly Items As New List(Of Parameter)

        Public Sub Append(ByVal Object1 As Object)
            Items.Add(Object1)
        End Sub
    End Class

    Public Class Recordset
        Friend Names As New List(Of String)
        Friend Rows As New List(Of Object())
        Friend Position As Integer

        Public Property CursorLocation() As CursorLocationEnum
        Public Property CursorType() As CursorTypeEnum
        Public Property LockType() As LockTypeEnum

        Public ReadOnly Property EOF() As Boolean
            Get
                Return Position >= Rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields() As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Public Sub Open(ByVal Source As Object, ByVal ActiveConnection As Object)
            Dim cmd As New Command With {.ActiveConnection = ActiveConnection, .CommandText = Source}
            Dim rs As Recordset = cmd.Execute()
            Names = rs.Names
            Rows = rs.Rows
            Position = 0
        End Sub

        Public Sub Close()
            Rows.Clear()
            Position = 0
        End Sub

        Public Sub MoveNext()
            If EOF Then Throw New COMException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            Position += 1
        End Sub
    End Class

    Public Class Fields
        Private ReadOnly rs As Recordset

        Friend Sub New(ByVal rs As Recordset)
            Me.rs = rs
        End Sub

        ''' <summary>A field by its position or by its name, the name read without regard to case.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim i As Integer
                If TypeOf Index Is String Then
                    i = rs.Names.FindIndex(Function(n) String.Equals(n, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Else
                    i = CInt(Index)
                End If
                If i < 0 OrElse i >= rs.Names.Count Then
                    Throw New COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                End If
                Return New Field(rs, i)
            End Get
        End Property
    End Class

    Public Class Field
        Private ReadOnly rs As Recordset
        Private ReadOnly index As Integer

        Friend Sub New(ByVal rs As Recordset, ByVal index As Integer)
            Me.rs = rs
            Me.index = index
        End Sub

        ''' <summary>The value in the current row: DBNull for NULL; raises past the last row.</summary>
        Public ReadOnly Property Value() As Object
            Get
                If rs.EOF Then Throw New COMException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
                Return rs.Rows(rs.Position)(index)
            End Get
        End Property
    End Class

End Namespace
