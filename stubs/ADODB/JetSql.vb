' Part of the ADODB stand-in: runs one statement written for JET (Access) on SQLite. The given SQL
' stays as the program wrote it; the differences between the two dialects are adapted here.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace ADODB

    ''' <summary>
    ''' The rules: one statement per Execute (one trailing ; is dropped, any other raises, as on
    ''' JET); "c int NOT NULL IDENTITY" becomes the rowid with AUTOINCREMENT; "bit NOT NULL"
    ''' defaults to 0 as a Yes/No field does; text columns compare without regard to case; index
    ''' names are made per table, also in "DROP INDEX n ON t"; @@identity is the last id inserted on
    ''' the connection; "ADD CONSTRAINT .. FOREIGN KEY" and "ALTER [COLUMN] c type" rebuild the table.
    ''' </summary>
    Friend Module JetSql
        Private Const Opts As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

        ''' <summary>Runs sql on db, fills rs with every row it gives; returns the rows changed.</summary>
        Friend Function Run(ByVal db As SqliteConnection, ByVal sql As String, ByVal params As List(Of Parameter), ByVal rs As Recordset) As Integer
            sql = SingleStatement(sql)
            Dim m As Match = Regex.Match(sql, "^\s*ALTER\s+TABLE\s+(\w+)\s+ADD\s+(CONSTRAINT\s+\w+\s+FOREIGN\s+KEY\b.*)$", Opts)
            If m.Success Then
                Rebuild(db, m.Groups(1).Value, Function(columns) columns & ", " & m.Groups(2).Value)
                Return 0
            End If
            m = Regex.Match(sql, "^\s*ALTER\s+TABLE\s+(\w+)\s+ALTER\s+(?:COLUMN\s+)?(\w+)\s+(.*)$", Opts)
            If m.Success Then
                Rebuild(db, m.Groups(1).Value, Function(columns) ReplaceColumn(columns, m.Groups(2).Value, TextTypes(m.Groups(2).Value & " " & m.Groups(3).Value)))
                Return 0
            End If
            If Regex.IsMatch(sql, "^\s*(CREATE\s+TABLE|ALTER\s+TABLE\s+\w+\s+ADD\s+COLUMN)\b", Opts) Then
                sql = Regex.Replace(sql, "(\w+)\s+int\s+NOT\s+NULL\s+IDENTITY\b", "$1 INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL", Opts)
                For Each id As Match In Regex.Matches(sql, "(\w+) INTEGER PRIMARY KEY AUTOINCREMENT")
                    sql = Regex.Replace(sql, ",\s*PRIMARY\s+KEY\s*\(\s*" & id.Groups(1).Value & "\s*\)", "", Opts)
                Next
                sql = Regex.Replace(sql, "\bbit\s+NOT\s+NULL\b", "bit NOT NULL DEFAULT 0", Opts)
                sql = TextTypes(sql)
            End If
            sql = Regex.Replace(sql, "^(\s*CREATE\s+(?:UNIQUE\s+)?INDEX\s+)(\w+)(\s+ON\s+)(\w+)", "$1$4_$2$3$4", Opts)
            sql = Regex.Replace(sql, "^\s*DROP\s+INDEX\s+(\w+)\s+ON\s+(\w+)\s*$", "DROP INDEX $2_$1", Opts)
            If Regex.IsMatch(sql, "^\s*SELECT\b", Opts) Then sql = Regex.Replace(sql, "@@identity", "last_insert_rowid()", Opts)

            Using cmd As New SqliteCommand(sql, db)
                For Each p As Parameter In params
                    cmd.Parameters.Add(New SqliteParameter With {.Value = p.Value})
                Next
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    For i As Integer = 0 To reader.FieldCount - 1
                        rs.Names.Add(reader.GetName(i))
                    Next
                    While reader.Read()
                        Dim row(reader.FieldCount - 1) As Object
                        For i As Integer = 0 To row.Length - 1
                            row(i) = ReadValue(reader, i)
                        Next
                        rs.Rows.Add(row)
                    End While
                    Return reader.RecordsAffected
                End Using
            End Using
        End Function

        Private Function SingleStatement(ByVal sql As String) As String
            sql = Regex.Replace(sql, ";\s*$", "")
            Dim quote As Char = ChrW(0)
            For Each c As Char In sql
                If quote <> ChrW(0) Then
                    If c = quote Then quote = ChrW(0)
                ElseIf c = "'"c OrElse c = """"c Then
                    quote = c
                ElseIf c = "["c Then
                    quote = "]"c
                ElseIf c = ";"c Then
                    Throw New COMException("Characters found after end of SQL statement.")
                End If
            Next
            Return sql
        End Function

        Private Function TextTypes(ByVal sql As String) As String
            Return Regex.Replace(sql, "([\w\]]\s+)(varchar\s*\(\s*\d+\s*\)|ntext|text)(?![\w(])", "$1$2 COLLATE NOCASE", RegexOptions.IgnoreCase)
        End Function

        ''' <summary>
        ''' A datetime column holds the text the program wrote (CStr of a Date, in the current
        ''' culture): it reads back as that Date, a time alone on no day.
        ''' </summary>
        Private Function ReadValue(ByVal reader As SqliteDataReader, ByVal i As Integer) As Object
            If reader.IsDBNull(i) Then Return DBNull.Value
            If Not String.Equals(reader.GetDataTypeName(i), "datetime", StringComparison.OrdinalIgnoreCase) Then Return reader.GetValue(i)
            Dim value As Date
            Dim text As String = reader.GetString(i)
            Return If(Date.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.NoCurrentDateDefault, value), value, CObj(text))
        End Function

        ''' <summary>Puts definition in place of the column named column in a table's column list.</summary>
        Private Function ReplaceColumn(ByVal columns As String, ByVal column As String, ByVal definition As String) As String
            Dim items As New List(Of String)
            Dim depth, start As Integer
            For i As Integer = 0 To columns.Length
                If i = columns.Length OrElse (columns(i) = ","c AndAlso depth = 0) Then
                    items.Add(columns.Substring(start, i - start))
                    start = i + 1
                ElseIf columns(i) = "("c Then
                    depth += 1
                ElseIf columns(i) = ")"c Then
                    depth -= 1
                End If
            Next
            Dim found As Integer = items.FindIndex(Function(item) String.Equals(item.Trim().Split()(0).Trim("["c, "]"c, """"c), column, StringComparison.OrdinalIgnoreCase))
            If found < 0 Then Throw New COMException("Column '" & column & "' does not exist.")
            items(found) = " " & definition
            Return String.Join(",", items)
        End Function

        ''' <summary>
        ''' Gives a table the column list change makes of its own, keeping its rows and indexes:
        ''' with foreign keys off, in one transaction, a new table is filled from the old one,
        ''' takes its place and name, and must then meet its foreign keys.
        ''' </summary>
        Private Sub Rebuild(ByVal db As SqliteConnection, ByVal table As String, ByVal change As Func(Of String, String))
            Dim name As String = Nothing, create As String = Nothing
            Dim indexes As New List(Of String)
            Using query As New SqliteCommand("SELECT type, name, sql FROM sqlite_master WHERE tbl_name = ? COLLATE NOCASE AND sql IS NOT NULL", db)
                query.Parameters.Add(New SqliteParameter With {.Value = table})
                Using reader As SqliteDataReader = query.ExecuteReader()
                    While reader.Read()
                        If reader.GetString(0) = "table" Then
                            name = reader.GetString(1)
                            create = reader.GetString(2)
                        ElseIf reader.GetString(0) = "index" Then
                            indexes.Add(reader.GetString(2))
                        End If
                    End While
                End Using
            End Using
            If create Is Nothing Then Throw New COMException("Cannot find table '" & table & "'.")
            Dim columns As String = create.Substring(create.IndexOf("(") + 1, create.LastIndexOf(")") - create.IndexOf("(") - 1)

            Exec(db, "PRAGMA foreign_keys=OFF; PRAGMA legacy_alter_table=ON")
            Try
                Using tx As SqliteTransaction = db.BeginTransaction()
                    Exec(db, "CREATE TABLE rm_rebuild (" & change(columns) & ")")
                    Exec(db, "INSERT INTO rm_rebuild SELECT * FROM """ & name & """")
                    Exec(db, "DROP TABLE """ & name & """")
                    Exec(db, "ALTER TABLE rm_rebuild RENAME TO """ & name & """")
                    For Each index As String In indexes
                        Exec(db, index)
                    Next
                    Using check As New SqliteCommand("PRAGMA foreign_key_check(""" & name & """)", db)
                        If check.ExecuteScalar() IsNot Nothing Then Throw New COMException("Rows of '" & name & "' break the new constraint.")
                    End Using
                    tx.Commit()
                End Using
            Finally
                Exec(db, "PRAGMA foreign_keys=ON")
            End Try
        End Sub

        Private Sub Exec(ByVal db As SqliteConnection, ByVal sql As String)
            Using cmd As New SqliteCommand(sql, db)
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Module

End Namespace
