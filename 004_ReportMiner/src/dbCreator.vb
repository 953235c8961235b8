Option Compare Text

Imports System.Data
Imports System.data.OleDb
Imports Microsoft.VisualBasic
Imports log4net
Imports System.Reflection


''' <summary>
''' Builds the Access metadata database from the shell file and upgrades its schema step by step.
''' One instance holds a single connection, command and recordset that every create and upgrade step
''' shares; each step overwrites CommandText before executing, so the steps must run one at a time.
''' </summary>
Public Class dbCreator
    ''' <summary>
    ''' The logger is shared across instances, and each constructor reassigns it to the same named
    ''' logger.
    ''' </summary>
    Private Shared log As ILog
    Private sStatus As String
    ''' <summary>
    ''' Set by SetBackup only after a successful copy and cleared at the start of each schema check,
    ''' so one check makes at most one backup file.
    ''' </summary>
    Private bBackedup As Boolean
    ''' <summary>
    ''' Holds the statement currently being built; every create and upgrade step overwrites it.
    ''' </summary>
    Private rmSQL As String

    ''' <summary>
    ''' SetBackup derives the backup file name from this path.
    ''' </summary>
    Friend dbPath As String = ""
    ''' <summary>
    ''' The single command that runs every DDL statement in this class. Each create and upgrade step
    ''' sets CommandText just before calling Execute, so nothing carries over between statements
    ''' except ActiveConnection. A second caller using the same instance at the same time would
    ''' overwrite the statement in flight.
    ''' </summary>
    Friend rmCmd As ADODB.Command
    ''' <summary>
    ''' SetDatabaseObjects puts a fresh Connection in this field on every call and drops whatever
    ''' object it held before. UpdateRptDatabaseSchema opens a connection of its own only when this
    ''' field is Nothing.
    ''' </summary>
    Friend rmCon As ADODB.Connection
    ''' <summary>
    ''' Receives the result of the version query in UpdateRptDatabaseSchema. That method sets it
    ''' back to Nothing at its end, so the field holds nothing meaningful between calls.
    ''' </summary>
    Friend rmRst As ADODB.Recordset
    ''' <summary>
    ''' Within this class, only the branch of SetDatabaseObjects taken when dbPath is already set
    ''' reads this string. The default-file branch and UpdateRptDatabaseSchema open
    ''' RMConfig.ConnectionString instead. A caller that sets dbPath therefore has to set this
    ''' string as well.
    ''' </summary>
    Friend rmConnectionString As String

    Private rstControl As ADODB.Recordset

    ' Default constructor
    Public Sub New()
        ' Configure reads the log4net settings from the application configuration file and runs
        ' again for every new instance.
        log = log4net.LogManager.GetLogger("RMLog")
        log4net.Config.XmlConfigurator.Configure()
    End Sub


    ''' <summary>
    ''' Prepares the connection and command. With no dbPath set, it uses the default file and builds
    ''' it from the shell copy if it is absent. With dbPath set, it opens rmConnectionString and
    ''' checks the stored version.
    ''' </summary>
    Public Sub SetDatabaseObjects()
        ' UpdateRptDatabaseSchema checks rmCon and rmCmd only for Nothing. It therefore reuses
        ' both objects in whatever state this method leaves them, opened or not.
        rmCon = New ADODB.Connection
        ' The command is created without a connection. ActiveConnection is assigned only in the
        ' branches below that also open rmCon.
        rmCmd = New ADODB.Command

        ' An empty dbPath means the default file is used. When that file already exists, this
        ' branch opens neither the connection nor the command.
        If Len(dbPath) = 0 Then
            ' The file name is appended directly, so RMConfig.DBPath must end with a path
            ' separator. For example, a value ending in "\Data\" gives "\Data\RptMiner5.mdb".
            dbPath = RMConfig.DBPath & "RptMiner5.mdb"
            'If there is no DB then the dbPath should be blank
            'if the datatbase doesn't exist, create it.
            If Dir(dbPath) = "" Then
                ' The shell file must be in the application's startup folder. FileCopy throws if
                ' it is absent, before any connection is opened.
                FileCopy(Application.StartupPath & "\new_db_shell.mdb", dbPath)

                ' RMConfig.ConnectionString must point at the file just copied, or the tables are
                ' created in a different database.
                rmCon.Open(RMConfig.ConnectionString)
                ' Binding the command here is what makes every create step in CreateRptDatabase
                ' run against the copied shell file. Those steps never set ActiveConnection
                ' themselves; they only change CommandText.
                rmCmd.ActiveConnection = rmCon

                ' The type name from reflection prefixes the log text, so the line shows dbCreator
                ' as its source. The same prefix is used in every create step.
                log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - creating default Access database")

                'means there are no database tables. Likely default mdb was copied
                'if so create database. Otherwise, update the database schema if necessary
                'it's easier to copy the default database file than create all the tables
                CreateRptDatabase(dbPath)

            End If


        Else
            ' rmConnectionString is opened as given; the caller sets it together with dbPath.
            rmCon.Open(rmConnectionString)
            ' The command is bound before the version query, but that query opens its own
            ' recordset directly on rmCon and does not go through rmCmd.
            rmCmd.ActiveConnection = rmCon

            'means there are no database tables. Likely default mdb was copied
            'if so create database. Otherwise, update the database schema if necessary
            'it's easier to copy the default database file than create all the tables


            rmSQL = "select isnull(controlvalue,0) ControlValue from RMDBControl where controlkey = 'version'"

            ' This local hides the class field of the same name, and the field is left untouched.
            Dim rstControl As New ADODB.Recordset

            ' A client-side static cursor fetches the single result row when the recordset is
            ' opened.
            rstControl.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' A static cursor gives a fixed snapshot of the result set. Reading one value from one
            ' row needs nothing more.
            rstControl.CursorType = ADODB.CursorTypeEnum.adOpenStatic
            ' With batch optimistic locking, no locks are taken while the row is read. The
            ' recordset is never edited in this method.
            rstControl.LockType = ADODB.LockTypeEnum.adLockBatchOptimistic

            ' The Try covers only the version query. Opening rmCon above is outside it, so a
            ' connection string that cannot be opened raises out of this method instead of
            ' reaching the message box.
            Try

                ' The SQL text and the connection object are passed directly to Open. The alias
                ' ControlValue in the query is the field name that the next lines read.
                rstControl.Open(rmSQL, rmCon)

                ' The comparison is textual. "5", "5.0" and "5.2.4" all pass, because "5" is a
                ' prefix of each, while "4.9" does not.
                If CStr(rstControl.Fields("ControlValue").Value) >= "5" Then
                    ' On both normal exits from the Try, the recordset is closed before the method
                    ' returns.
                    rstControl.Close()
                    ' For a version of "5" or higher, SetDatabaseObjects does nothing more. Moving
                    ' such a database through the later schema steps is left to
                    ' UpdateRptDatabaseSchema.
                    Exit Sub
                End If

                ' Below "5" the recordset is only closed and a line is logged; no tables are
                ' created in this branch.
                rstControl.Close()

                ' This log line is the only record that the stored version compared below "5".
                log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - creating specified database")

            Catch ex As Exception
                ' Any failure in the open or the read, including an absent RMDBControl table, ends
                ' here. The method then returns normally with the connection still open.
                MsgBox(ErrorToString, MsgBoxStyle.Critical, "Could not access SQL Server.")

            End Try

        End If

    End Sub


    ''' <summary>
    ''' Reads the stored version and applies, in ascending order, every step whose number is above
    ''' it. Each successful step writes its number to RMDBControl, so an interrupted run resumes at
    ''' the first step that did not complete.
    ''' </summary>
    Public Sub UpdateRptDatabaseSchema(ByVal indbPath As String)

        ' This line is logged on every call, including the nested call that CreateRptDatabase
        ' makes right after building a new file.
        log.Debug("Check for necessary Schema updates")
        ' sVersion carries the version through the whole method. It is read once from RMDBControl
        ' and then moved forward in memory after each step, so each later comparison sees the
        ' version the previous step just wrote.
        Dim sVersion As String = ""

        ' When the file does not exist, SetDatabaseObjects creates it, and CreateRptDatabase then
        ' calls this method again. That nested call applies every step and records the final
        ' version, so the version read further down already reflects it and the steps below are
        ' skipped.
        If Dir(indbPath) = "" Then
            ' Clearing dbPath sends SetDatabaseObjects down its default-file branch, which builds
            ' the path RMConfig.DBPath & "RptMiner5.mdb". The argument indbPath only decides
            ' whether that happens; it is not the file that gets created.
            dbPath = ""
            ' When this returns, rmCon and rmCmd point at the new file and the nested upgrade has
            ' already run. The tests for Nothing below therefore find both objects set.
            SetDatabaseObjects()
        End If

        ' The flag is cleared so that the first step in this call that calls SetBackup copies the
        ' file again, even if an earlier call already made a backup.
        bBackedup = False

        ' A connection exists already if SetDatabaseObjects ran on this instance; only when it did
        ' not is the configured connection string opened here.
        If rmCon Is Nothing Then
            ' This branch runs when an instance is used for an upgrade without SetDatabaseObjects
            ' having been called on it first.
            rmCon = New ADODB.Connection
            ' The configured string is used here, not rmConnectionString. An upgrade through this
            ' branch therefore works on whichever database the configuration names.
            rmCon.Open(RMConfig.ConnectionString)
        End If

        ' An existing command is reused with whatever connection it was given earlier.
        If rmCmd Is Nothing Then
            rmCmd = New ADODB.Command
            ' The new command is bound to rmCon, whichever of the two branches above supplied that
            ' connection.
            rmCmd.ActiveConnection = rmCon

        End If

        ' The key 'version' names the single control row that this class reads and writes.
        ' createRMDBControl creates the table, and UpdateRMDBControl keeps the row up to date.
        rmCmd.CommandText = "Select controlvalue from RMDBControl where controlkey = 'version'"
        ' Command.Execute returns a new recordset, by default a forward-only one. Only its first
        ' row is read, and the field is cleared at the end of the method.
        rmRst = rmCmd.Execute

        ' EOF means RMDBControl has no 'version' row, which also happens when the insert in
        ' CreateRptDatabase failed.
        If rmRst.EOF = False Then

            ' ControlValue is a varchar column, so the version arrives as text such as "5.1.1" and
            ' is compared as text from here on.
            sVersion = rmRst.Fields("controlvalue").Value
        Else
            ' An empty version makes every step below apply.
            sVersion = ""
            ' Execution goes on after this message. The empty version makes every step apply,
            ' starting with drops of CommonFormatting columns that must still exist for the 5.05
            ' step to succeed.
            log.Debug("Database version could not be determined and cannot be updated.")

        End If

        ' Versions are compared as text, character by character, and Option Compare Text also
        ' ignores case. For example, "5.0" < "5.05" because it is a prefix, "5.05" < "5.1.1"
        ' because the third character '0' sorts before '1', and "5.1.1" < "5.2.2". Any new step
        ' number must sort after "5.2.4" as text; "5.10" would sort before "5.2". An empty version
        ' sorts below everything, so every step runs.
        If sVersion < "5.05" Then

            ' Each statement in this block assumes the previous one succeeded. After a partial
            ' run, the version row still reads the old value, so a rerun fails at the first drop
            ' of a column that is already gone, and the version is never advanced.
            Try
                ' The backup is taken before the first statement that alters the schema, and at
                ' most once per call, because bBackedup is cleared above.
                SetBackup()
                ' The old columns are dropped before the new ones are added, so the table never
                ' holds both pairs.
                rmCmd.CommandText = "alter table commonformatting drop column hypertexttext"
                ' This drop fails if HypertextText is already gone, as it is on a database where
                ' this step ran partly before. The Catch below then rethrows.
                rmCmd.Execute()

                rmCmd.CommandText = "alter table commonformatting drop column hypertexttype"
                ' createCommonFormattingTable declares this column NOT NULL. Dropping it removes
                ' the column together with its values in every row.
                rmCmd.Execute()

                rmCmd.CommandText = "alter table commonformatting add column HyperlinkText varchar(255) null"
                ' The new column is nullable, so rows already in the table simply receive null in
                ' it.
                rmCmd.Execute()

                rmCmd.CommandText = "alter table commonformatting add column HyperlinkType varchar(255) null"
                ' HyperlinkFormatting already has columns with these same two names. After this
                ' step the names exist in both tables.
                rmCmd.Execute()

                ' This changes HorizontalAlignment from the int type given at creation to
                ' varchar(255). Existing values are converted by the database engine, not by this
                ' code.
                rmCmd.CommandText = "alter table commonformatting alter horizontalalignment varchar(255) null"
                ' This is the last statement of the step. The version moves to 5.05 only after it
                ' succeeds.
                rmCmd.Execute()

                ' The log line is written before the control row is updated, so a 5.05 entry in
                ' the log does not prove that RMDBControl changed.
                log.Debug("Applied 5.05 Schema update")
                ' sVersion is set in memory first because UpdateRMDBControl takes the value as a
                ' parameter. If that call throws, the Catch rethrows, and the in-memory value no
                ' longer matters.
                sVersion = "5.05"
                ' The version is written only after every statement in the step has succeeded. On
                ' failure sVersion keeps its older value, so the comparisons below still see the
                ' database as older.
                UpdateRMDBControl(sVersion, rmCmd, "U")

            Catch ex As Exception
                ' The later steps are not applied over a failed one, so this one is retried.
                log.Debug("Error applying dbd update 5.05: " & ex.ToString)
                ' Rethrowing ends UpdateRptDatabaseSchema. When the call came from
                ' CreateRptDatabase, the exception also passes through CreateRptDatabase and
                ' SetDatabaseObjects, because neither wraps that call in a Try.
                Throw
            End Try

        End If

        ' After the step above, sVersion is "5.05", and "5.05" < "5.1.1" holds. A database
        ' upgraded in the same call therefore goes straight on into this step.
        If sVersion < "5.1.1" Then
            Try
                ' bBackedup is already True if the 5.05 step ran in this call, so a copy is made
                ' here only when 5.05 was skipped. A database that CreateRptDatabase has just
                ' built also gets a backup, because the flag is cleared when its nested upgrade
                ' starts.
                SetBackup()
                ' Dropping the table discards every Font row it held; the table is rebuilt empty
                ' below.
                rmCmd.CommandText = "drop table font "
                ' Dropping the table also removes the FK_Font_Reports constraint that
                ' createFontTable added, because a constraint is dropped together with its table.
                rmCmd.Execute()

                ' The key gains Reportobject_Id, so one Font_Id can hold different rows per report
                ' object. Unlike createFontTable, this version adds no foreign key to Reports, so
                ' deleting a report does not cascade to these rows.
                rmCmd.CommandText = "CREATE TABLE  Font ( " & vbCrLf & _
                               " Report_Id int NOT NULL, " & vbCrLf & _
                               " Reportobject_Id int NOT NULL, " & vbCrLf & _
                               " Font_Id int NOT NULL, " & vbCrLf & _
                               " Bold bit NOT NULL, " & vbCrLf & _
                               " Charset int NOT NULL, " & vbCrLf & _
                               " Italic bit NOT NULL, " & vbCrLf & _
                               " FontName varchar(255) NOT NULL, " & vbCrLf & _
                               " FontSize float NOT NULL, " & vbCrLf & _
                               " Strikethrough bit NOT NULL, " & vbCrLf & _
                               " Underline bit NOT NULL, " & vbCrLf & _
                               " Weight int NOT NULL, " & vbCrLf & _
                               " PRIMARY KEY(Report_Id,reportobject_id, Font_Id)  " & vbCrLf & _
                               " ) ;"
                ' If this create fails after the drop succeeded, the database is left without a
                ' Font table and the stored version stays below 5.1.1. The Catch below does not
                ' rethrow.
                rmCmd.Execute()

                ' This line is reached only when both the drop and the create succeeded.
                log.Debug("Applied 5.1.1 Schema update")
                ' Moving sVersion forward here lets the 5.2.2 comparison below see the new value
                ' without reading RMDBControl again.
                sVersion = "5.1.1"
                ' The version is recorded before the views are created. A failing view does not
                ' hold the version back, and the view blocks below run only on an upgrade from
                ' below 5.1.1.
                UpdateRMDBControl(sVersion, rmCmd, "U")

            Catch ex As Exception
                ' Unlike the 5.05 step, this Catch does not rethrow. The views and the 5.2.x steps
                ' below still run, and once one of them records a higher version, this step is no
                ' longer selected on a later run.
                log.Debug("Error applying dbd update 5.1.1: " & ex.ToString)
            End Try

            ' Each view has its own Try with an empty Catch. If a view of the same name already
            ' exists, its Create fails silently and the remaining views are still attempted.
            Try

                ' Each count column is a correlated subquery per report. The join to
                ' Report_Statistics drops any report that has no statistics row.
                rmSQL = "Create view AllDatabaseFieldsUsedInReport as " & vbCrLf & _
"SELECT r.Report_ID, r.ReportFileName, r.Title, r.RevisionNumber, r.Author, rs.Created, rs.TotalEditTime, rs.LastSavedBy, rs.LastSaved, " & _
"(select count(*) from ReportObjects ro  where  r.Report_ID =  ro.Report_ID) AS ObjectCount, " & _
"(select count(*) from SubReportObjects sro  where  r.Report_ID =  sro.Report_ID) AS SubReportCount, " & vbCrLf & _
" (select count(*) from Tables t  where  r.Report_ID =  t.Report_ID) AS TableCount, " & _
"(select count(*) from GroupNameFields gnf where  r.Report_ID =  gnf.Report_ID) AS GroupCount, " & _
"(select count(*) from sections s  where  r.Report_ID =  s.Report_ID) AS SectionCount, " & _
"(select count(*) from FormulaFields f  where  r.Report_ID =  f.Report_ID) AS FormulaCount " & vbCrLf & _
" FROM Reports AS r, Report_Statistics AS rs " & _
"WHERE r.Report_id=rs.Report_ID;"

                ' The view text goes through rmSQL, like the create steps, before it is handed to
                ' the shared command.
                rmCmd.CommandText = rmSQL
                ' AllDatabaseFieldsUsedInReport and viewReportMetrics below are built from the
                ' same SELECT; only the view name and the way the WHERE is written differ.
                rmCmd.Execute()

            Catch ex As Exception
            End Try

            ' A separate Try means that a failure of the first view does not stop this one from
            ' being attempted.
            Try
                ' The WHERE joins on the same pair of columns as the previous view. The extra
                ' parentheses and brackets do not change which rows match.
                rmSQL = "Create view viewReportMetrics as " & vbCrLf & _
                " SELECT r.Report_ID, r.ReportFileName, r.Title, r.RevisionNumber, r.Author, rs.Created, rs.TotalEditTime, rs.LastSavedBy, rs.LastSaved, " & _
"(select count(*) from ReportObjects ro  where  r.Report_ID =  ro.Report_ID) AS ObjectCount, " & _
"(select count(*) from SubReportObjects sro  where  r.Report_ID =  sro.Report_ID) AS SubReportCount, " & vbCrLf & _
"(select count(*) from Tables t  where  r.Report_ID =  t.Report_ID) AS TableCount, " & _
"(select count(*) from GroupNameFields gnf where  r.Report_ID =  gnf.Report_ID) AS GroupCount, " & _
"(select count(*) from sections s  where  r.Report_ID =  s.Report_ID) AS SectionCount, " & _
"(select count(*) from FormulaFields f  where  r.Report_ID =  f.Report_ID) AS FormulaCount " & vbCrLf & _
" FROM Reports AS r, Report_Statistics AS rs " & vbCrLf & _
" WHERE (((r.Report_ID)=[rs].[Report_ID]));"

                rmCmd.CommandText = rmSQL
                ' A failure here, for example because the view already exists, is discarded by the
                ' empty Catch below.
                rmCmd.Execute()

            Catch ex As Exception
            End Try


            ' This Try protects only the cross-reference view. Its failure is discarded like the
            ' two above, and the method continues with the 5.2.2 comparison.
            Try
                ' Each branch labels its rows with a source: Ref, Field, Selection, Group or
                ' Formula. Matching is by substring (InStr <> 0), so a database field name
                ' contained in a longer name also matches; for example, "Amount" is found inside
                ' "AmountDue". UNION removes duplicate rows across the branches.
                rmSQL = "Create view viewReportColumnCrossRef  as " & vbCrLf & _
"SELECT r.ReportName, dbf.DatabaseFieldDisplayName, dbf.DatabaseFieldName, dbf.NumberOfBytes, dbf.ValueType, dbf.TableAliasName,  r.Report_Id , 'Ref' as 'Reference' FROM Fields f, DatabaseFields dbf, Reports r " & _
" WHERE f.Report_Id = dbf.Report_Id and dbf.Report_Id = r.Report_Id and  f.Kind In (5,3) AND (InStr(f.name,dbf.name)<>0); " & vbCrLf & _
" Union " & vbCrLf & _
" SELECT r.ReportName, dbf.DatabaseFieldDisplayName, dbf.DatabaseFieldName,dbf.NumberOfBytes, dbf.ValueType, dbf.TableAliasName,  r.Report_Id , 'Field' " & _
" FROM Fields f, DatabaseFields dbf, Reports r " & _
"WHERE r.Report_Id = dbf.Report_Id and r.Report_Id = f.Report_Id  AND f.Field_Id =dbf.Field_Id; " & vbCrLf & _
" Union " & vbCrLf & _
" SELECT r.ReportName, dbf.DatabaseFieldDisplayName, dbf.DatabaseFieldName,dbf.NumberOfBytes, dbf.ValueType, dbf.TableAliasName,  r.Report_Id , 'Selection'" & _
" FROM DatabaseFields dbf,  Reports r , Fields f " & _
"WHERE dbf.Report_Id = r.Report_Id  AND (InStr(r.recordselectionformula,dbf.name)<>0); " & vbCrLf & _
" Union " & vbCrLf & _
" SELECT r.ReportName, dbf.DatabaseFieldDisplayName, dbf.DatabaseFieldName,dbf.NumberOfBytes, dbf.ValueType, dbf.TableAliasName,  r.Report_Id , 'Group'" & _
" FROM DatabaseFields dbf,  Reports r " & _
"WHERE dbf.Report_Id = r.Report_Id and ( ((InStr(r.groupselectionformula,dbf.name))<>0)); " & vbCrLf & _
" Union " & vbCrLf & _
" SELECT r.ReportName, dbf.DatabaseFieldDisplayName, dbf.DatabaseFieldName,dbf.NumberOfBytes, dbf.ValueType, dbf.TableAliasName,  r.Report_Id , 'Formula' " & _
" FROM DatabaseFields dbf, Reports r ,  FormulaFields ff " & _
"WHERE dbf.Report_Id = r.Report_Id and r.Report_Id = ff.Report_Id  and ( ((InStr(ff.formulatext,dbf.name))<>0));"


                ' rmSQL holds the whole five-branch statement as one string. The semicolons inside
                ' it are part of the text sent to the database.
                rmCmd.CommandText = rmSQL
                rmCmd.Execute()

            Catch ex As Exception
            End Try

        End If

        ' The whole step is inside one Try. If the drop or the create fails, the version update is
        ' skipped and the failure leaves the method, so no later step runs over it.
        If sVersion < "5.2.2" Then

            ' The drop and the create share one Try. If the drop succeeds and the create fails,
            ' Tables has no index named PrimaryKey, and a later run then fails at the drop.
            Try
                ' The drop has to come first, because the new index reuses the name PrimaryKey.
                rmSQL = "DROP INDEX PrimaryKey ON Tables"

                ' The drop fails if Tables has no index of this name, for example when the index
                ' step in createDatabaseTablesTable did not complete.
                rmCmd.CommandText = rmSQL
                rmCmd.Execute()


                ' With this index, two rows of the same report cannot share a Location. For
                ' example, two tables both read from the same file path in report 7 would be
                ' rejected.
                rmSQL = "   CREATE UNIQUE INDEX PrimaryKey " & vbCrLf & _
                     " ON Tables " & vbCrLf & _
                     " (      Report_Id , " & vbCrLf & _
                     "        Location " & vbCrLf & _
                     " )"

                rmCmd.CommandText = rmSQL
                ' After this statement, two tables with the same Name in one report are allowed,
                ' which the 5.0 index on (Report_Id, Name) rejected. Two rows with the same
                ' Location in one report now collide instead.
                rmCmd.Execute()

                ' These lines run only when both the drop and the create above succeeded.
                log.Debug("Applied 5.2.2 Schema update")
                sVersion = "5.2.2"
                ' The control row is written through rmCmd, so it goes to the same database that
                ' the index statements just changed.
                UpdateRMDBControl(sVersion, rmCmd, "U")

            Catch ex As Exception
                ' This Throw passes the exception on without logging it, unlike the 5.05 Catch.
                ' The only trace of a 5.2.2 failure is the exception itself.
                Throw
            End Try
        End If

        ' This step and 5.2.4 have no Try. A failure here leaves the method with the exception,
        ' and neither this version nor any later step is recorded.
        If sVersion < "5.2.3" Then

            ' This drops the index built by the 5.2.2 step. On a database where the 5.2.2 drop
            ' succeeded but its create did not, this statement fails in the same way.
            rmSQL = "   drop INDEX PrimaryKey on tables"

            rmCmd.CommandText = rmSQL
            rmCmd.Execute()


            ' This index replaces the one from the 5.2.2 step under the same name. Uniqueness is
            ' now per report, server, table id and name, so the same Location may appear more than
            ' once.
            rmSQL = "   CREATE UNIQUE INDEX PrimaryKey " & vbCrLf & _
                 " ON Tables " & vbCrLf & _
                 " (      Report_Id , " & vbCrLf & _
                 "        server_Id , " & vbCrLf & _
                 "        table_Id , " & vbCrLf & _
                 "        Name " & vbCrLf & _
                 " )"

            rmCmd.CommandText = rmSQL
            ' A unique index cannot be created over rows that already break it. Existing
            ' duplicates of (Report_Id, server_Id, table_Id, Name) therefore stop the upgrade at
            ' this statement.
            rmCmd.Execute()

            ' This line is reached only when the drop and the create both succeeded, because no
            ' Try catches a failure in this step.
            log.Debug("Applied 5.2.3 Schema update")
            sVersion = "5.2.3"
            ' The control row now reads 5.2.3, so on the next call only the 5.2.4 step can still
            ' apply.
            UpdateRMDBControl(sVersion, rmCmd, "U")

        End If

        If sVersion < "5.2.4" Then

            ' createFieldsTable built this index on (Report_Id, Name). Dropping it removes the
            ' rule that field names are unique within a report.
            rmSQL = "   drop INDEX IDX_Report_Id_Name on fields"

            rmCmd.CommandText = rmSQL
            rmCmd.Execute()


            ' The index keeps the name IDX_Report_Id_Name although Name is no longer one of its
            ' columns. Any later step that drops it must use this name.
            rmSQL = "   CREATE UNIQUE INDEX IDX_Report_Id_Name " & vbCrLf & _
                 " ON Fields " & vbCrLf & _
                 " (      Field_Id , " & vbCrLf & _
                 "        Report_Id , " & vbCrLf & _
                 "        kind " & vbCrLf & _
                 " )"

            rmCmd.CommandText = rmSQL
            ' The primary key of Fields is (Field_Id, Report_Id), so every row already differs on
            ' those two columns. This index, which adds kind, can therefore never reject a row
            ' that the key accepts.
            rmCmd.Execute()

            log.Debug("Applied 5.2.4 Schema update")
            sVersion = "5.2.4"
            ' This is the last step, so after a full run the control row reads "5.2.4". That value
            ' passes the check against "5" in SetDatabaseObjects.
            UpdateRMDBControl(sVersion, rmCmd, "U")

        End If

        ' Only the reference to the version recordset is dropped. rmCon and rmCmd stay assigned
        ' for later calls on this instance.
        rmRst = Nothing

    End Sub

    ''' <summary>
    ''' This method runs on the command passed in, not on the field of the same name, so it writes
    ''' to whichever database that command is connected to.
    ''' </summary>
    Public Sub UpdateRMDBControl(ByVal sVersion As String, ByVal rmCmd As ADODB.Command, ByVal sAction As String)
        'This procedure updates the DatabaseRMControl table with the current database version number
        'This sub should only be run if you have established a backup of the database you are updating
        'Previous version numbers 5.0
        Dim sSQL As String

        ' "U" assumes the 'version' row already exists. An UPDATE that matches no row raises no
        ' error and leaves the table without a version.
        If sAction = "U" Then
            'this is a database schema update
            sSQL = "Update RMDBControl set ControlValue = '" & Replace(sVersion, "'", "''") & "' where ControlKey = 'version'"
            ' The command is the rmCmd parameter, so its ActiveConnection decides the target
            ' database. Replace in the line above doubles single quotes; for example, 5'1 becomes
            ' '5''1', which is still one literal.
            rmCmd.CommandText = sSQL
            ' adExecuteNoRecords tells ADO that the statement returns no rows, so no recordset is
            ' built for the update.
            rmCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

        Else
            'this is the first time that this has been run
            sSQL = "Insert into RMDBControl (ControlKey, ControlValue) values ('version', '" & Replace(sVersion, "'", "''") & "')"
            ' If the 'version' row already exists, the primary key on ControlKey rejects this
            ' insert. CreateRptDatabase catches and logs that failure.
            rmCmd.CommandText = sSQL
            ' Only the insert creates the control row. Every later version change goes through the
            ' "U" branch above and relies on this row existing.
            rmCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

        End If

    End Sub


    ' Create an empty, Reporter database - if necessary
    Friend Sub CreateRptDatabase(ByVal dbPath As String)

        ' This repeats the logger setup from the constructor, so logging is configured even if the
        ' constructor's setup did not take effect.
        log = log4net.LogManager.GetLogger("RMLog")
        ' Configure reads the configuration file again, so logging settings changed since the
        ' constructor ran take effect from here.
        log4net.Config.XmlConfigurator.Configure()


        ' The order is the dependency order of the foreign keys. Each ALTER TABLE ... FOREIGN KEY
        ' needs its referenced table to exist already, for example Reports before
        ' Report_Statistics, Tables before DatabaseFields, Areas before Sections before
        ' ReportObjects, and SortFields before GroupSortFields. Moving a step above the table it
        ' references makes that step fail.
        Try

            ' Each create step returns 0 on success. On failure it shows a message box and returns
            ' 1, which is turned into an exception here.
            If createReportOwnerTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")

            ' This is the only step that returns a Boolean, True on failure, so it is tested as a
            ' condition rather than against zero.
            If createReportTable() Then Throw New System.Exception("Error creating Report Miner Database")

            ' Report_Statistics, Printer, Servers, Databases and Tables all carry a cascading
            ' foreign key to Reports, so each of them must come after createReportTable.
            If createReportStatsTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' Printer is keyed on Report_Id alone, so each report has at most one printer row.
            If createPrinterTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' Servers has an identity key of its own but is still tied to Reports, so deleting a
            ' report removes its server rows.
            If createDatabaseServerTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' Databases references only Reports. Its server_Id column has no key to Servers, so no
            ' constraint enforces its order relative to the Servers step.
            If createDatabaseTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' Tables must exist before DatabaseFields and TableLinks, whose composite foreign keys
            ' point at (Report_Id, Table_Id).
            If createDatabaseTablesTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' Fields is the parent of most field tables below, including ParameterFields,
            ' FormulaFields, SortFields, GroupNameFields and FieldObjects, and of the subreport
            ' side of SubreportLinks.
            If createFieldsTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' DatabaseFields references Tables, and FieldLinks and BlobObjects later reference
            ' DatabaseFields, so this step sits between those two groups.
            If createDatabaseTableFieldsTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' TableLinks has two foreign keys into Tables, one for each end of a link, and both
            ' need Tables to exist.
            If createDatabaseTableLinksTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' FieldLinks references DatabaseFields twice, so it must come after the DatabaseFields
            ' step above.
            If createDatabaseTableLinkFieldsTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' ParameterFields references Fields, which the step two lines above creates.
            If createParametersTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' Export_Options is keyed on Report_Id alone, so each report has one export settings
            ' row at most.
            If createExportOptionsTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' FormulaFields references Fields, and its FormulaText column is what the
            ' cross-reference view searches for database field names.
            If createFormulaFieldsTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' GroupNameFields references both Reports and Fields, and both exist by now.
            If createGroupNameFields() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' SortFields must come before GroupSortFields and RecordSortFields, which reference
            ' its identity column SortField_Id.
            If createSortFields() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' GroupSortFields references SortFields, created in the previous step.
            If createGroupSortFields() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' RecordSortFields has the same two foreign keys as GroupSortFields, so it too depends
            ' on Reports and SortFields.
            If createRecordSortFields() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' SQLExpressionFields references Fields only.
            If createSQLExpressionFields() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' Only the summary's own (Field_Id, Report_Id) is keyed to Fields. SummarizedField_Id
            ' and SecondarySummarizedField_Id carry no constraint.
            If createSummaryFields() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' RunningTotalFields keys only its own field to Fields. Its condition and summarized
            ' field ids carry no constraint.
            If createRunningTotalFields() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' Areas must come before Sections, whose foreign key points at (Report_Id, Area_Id).
            If createAreasTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' SpecialVarFields depends only on Fields, so its place after Areas is not required by
            ' any key.
            If createSpecialVarFields() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' Sections references Areas, and ReportObjects references Sections, so these three
            ' steps must keep this relative order.
            If createSectionsTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' ConditionalFormulas is keyed only to Reports. Its Area_Id, Section_Id and
            ' ReportObject_Id are nullable and not checked against any table.
            If createConditionalFormulasTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' ReportObjects is created after Sections, which it references, and before every
            ' object and formatting table that references it.
            If createReportObjectsTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' This step also creates the unique index on ReportObjects that the later object and
            ' formatting tables need for their foreign keys.
            If createTextObjectTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' From here on, most tables reference ReportObjects by (Report_Id, ReportObject_Id)
            ' and rely on the IDX_ReportObjects index built in the text object step.
            If createObjectPositionTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' LineObjects references ReportObjects only. EndSection_ID is not checked against
            ' Sections.
            If createLineObjectTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' BorderFormatting holds one row per report object.
            If createBorderFormattingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' FieldObjects needs both Fields and ReportObjects, and both exist by this point.
            If createFieldObjectTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' CommonFormatting is built in its 5.0 layout here; the 5.05 upgrade step later drops
            ' two of its columns and retypes HorizontalAlignment.
            If createCommonFormattingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' ParagraphFormatting holds one row per report object.
            If createParagraphFormattingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' Font is built in its 5.0 layout here. The 5.1.1 upgrade step drops it and recreates
            ' it with a different key.
            If createFontTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' FontFormatting carries a Font_Id, but no foreign key ties it to Font, so the Font
            ' rebuild in the 5.1.1 step does not touch this table.
            If createFontFormattingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' HyperlinkFormatting holds one row per report object.
            If createHyperlinkFormattingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' FieldElementsMapping allows several rows per report object, because its key also
            ' contains FieldElement_Id and FieldElementSeq.
            If createFieldElementsMappingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' BoxObjects references ReportObjects only.
            If createBoxObjectTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' BlobObjects needs DatabaseFields as well as ReportObjects, and both exist by this
            ' point.
            If createBlobObjectTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' The formatting steps from here through TimeFormatting each hold one row per report
            ' object and reference only ReportObjects.
            If createBooleanFormattingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            If createCurrencyFormattingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            If createDateFormattingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            If createDateTimeFormattingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            If createNumberFormattingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            If createTimeFormattingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' CrossTabObjects references ReportObjects, not any cross-tab group table.
            If createCrossTabObjectTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' CrossTabGroups also references ReportObjects directly, so its order relative to
            ' CrossTabObjects is not enforced by a key.
            If createCrossTabGroupTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' OleObjects holds one row per report object.
            If createOleObjectsTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            If createPictureFormattingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' OlapGridObjects holds only a name and kind per report object.
            If createOlapGridObjectTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' GraphObjects stores many font ids and a CrossTabObject_Id, none of which is tied to
            ' another table by a key.
            If createGraphObjectTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' ObjectFieldMapping holds one Field_Id per report object; Field_Id is not checked
            ' against Fields.
            If createObjectFieldMappingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' MapObjects references ReportObjects only.
            If createMapObjectTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' SubreportObjects stores SubReport_Report_Id without a key to Reports, so a subreport
            ' can be stored before or after its parent.
            If createSubreportObjectTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' SubreportFormatting references ReportObjects, like the object tables before it.
            If createSubreportFormattingTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' SubreportLinks references Fields by the subreport's field and report ids, so it has
            ' to follow createFieldsTable.
            If createSubreportLinksTable() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")
            ' RMDBControl is created last. If any earlier step fails, it is not created, and the
            ' version insert below fails as well.
            If createRMDBControl() <> 0 Then Throw New System.Exception("Error creating Report Miner Database")

        Catch e As System.Exception
            ' Only a fixed text is logged; the failing step has already shown the database error
            ' in its message box. Execution then goes on to the version insert below.
            log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - database creation failed")

        End Try


        ' Add Revision History to the Reporter database
        Try
            ' Any action other than "U" inserts the row. This records "5.0", so the call below
            ' applies every upgrade step to the freshly built tables.
            UpdateRMDBControl("5.0", rmCmd, "I")

        Catch ex As Exception
            ' A failed insert is only logged. UpdateRptDatabaseSchema then runs anyway and finds
            ' no 'version' row.
            log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - database schema update failed")

        End Try


        ' The tables built above are the 5.0 layout. The upgrade steps then change them by name:
        ' the CommonFormatting columns, Font, the Tables index PrimaryKey and the Fields index
        ' IDX_Report_Id_Name. A change to any of those creators has to stay compatible with the
        ' drops and alters in UpdateRptDatabaseSchema.
        UpdateRptDatabaseSchema(dbPath)
    End Sub

    ''' <summary>
    ''' Each create step logs, runs its DDL on the shared command and returns 0, or shows the error
    ''' text in a message box and returns 1. The statements inside one step are not undone on
    ''' failure, so a table can remain without its keys or indexes.
    ''' </summary>
    Private Function createReportOwnerTable() As Integer
        ' Each step logs its name before it runs any SQL, so the last such line in the log shows
        ' which table was being built when a failure occurred.
        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create ReportOwner Table ")

        ' The Try wraps every statement of the step, so the first failing Execute skips the rest
        ' of them.
        Try

            ' IDENTITY makes the database assign ReportOwner_id, so inserts leave that column out.
            rmSQL = "CREATE TABLE ReportOwner(   " & vbCrLf & _
            "ReportOwner_id int  NOT NULL IDENTITY,    " & vbCrLf & _
            "Name varchar(255) NOT NULL,    " & vbCrLf & _
            "PRIMARY KEY (ReportOwner_id)     " & vbCrLf & _
            ")"

            ' rmCmd must already be bound to an open connection. The create steps rely on
            ' SetDatabaseObjects having done that before CreateRptDatabase runs.
            rmCmd.CommandText = rmSQL
            rmCmd.Execute()

            ' Zero is the success code that CreateRptDatabase compares with <> 0.
            Return (0)

        Catch
            ' ErrorToString with no argument returns the message of the current Err, which the
            ' failed Execute has set. The box blocks until the user closes it.
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createReportOwnerTable.")
            ' Returning 1 makes CreateRptDatabase throw and skip every later step, including the
            ' creation of RMDBControl.
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' This step returns a Boolean instead of an Integer: False means success and True failure.
    ''' </summary>
    Private Function createReportTable() As Boolean

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create Reports Table ")

        Try

            ' ReportOwner_Id is nullable, and this step adds no foreign key to ReportOwner, so any
            ' integer or null is accepted in it.
            rmSQL = "CREATE TABLE Reports( " & vbCrLf & _
                            "Report_Id int NOT NULL IDENTITY, " & vbCrLf & _
                            "ReportFileName   varchar (255) NOT NULL, " & vbCrLf & _
                             "ReportName   varchar (255) NOT NULL, " & vbCrLf & _
                            "RevisionNumber   int  NOT NULL, " & vbCrLf & _
                            "Author   ntext  NULL, " & vbCrLf & _
                            "Comments   ntext  NULL, " & vbCrLf & _
                            "Subject   ntext  NULL, " & vbCrLf & _
                            "Template   ntext  NULL, " & vbCrLf & _
                            "Title   ntext  NULL, " & vbCrLf & _
                            "SavePreviewPicture   bit  NOT NULL, " & vbCrLf & _
                            "TopMargin   float  NOT NULL, " & vbCrLf & _
                            "BottomMargin   float  NOT NULL," & vbCrLf & _
                            "LeftMargin   float  NOT NULL, " & vbCrLf & _
                            "RightMargin   float  NOT NULL, " & vbCrLf & _
                            "CanSelectDistinctRecords bit  NOT NULL, " & vbCrLf & _
                            "EnableAsyncQuery   bit  NOT NULL, " & vbCrLf & _
                            "EnablePushDownGroupBy    bit  NOT NULL, " & vbCrLf & _
                            "EnableSaveDataWithReport bit Not NULL, " & vbCrLf & _
                            "EnableSavePreviewPicture bit Not NULL, " & vbCrLf & _
                            "enableSaveSummariesWithReport bit Not NULL, " & vbCrLf & _
                            "EnableSelectDistinctRecords bit Not NULL, " & vbCrLf & _
                            "EnableUseDummyData bit Not NULL, " & vbCrLf & _
                            "ErrorOnMaxNumOfRecords bit Not NULL, " & vbCrLf & _
                            "HasRecords   varchar(255)  NOT NULL, " & vbCrLf & _
                            "HasSavedData   bit  NOT NULL, " & vbCrLf & _
                            "InitialDataContext   varchar(255)  NOT NULL, " & vbCrLf & _
                            "InitialReportPartName   varchar(255)  NOT NULL, " & vbCrLf & _
                            "MaxNumOfRecords   int NOT NULL, " & vbCrLf & _
                            "recordselectionformula   ntext  NULL, " & vbCrLf & _
                            "SQLStatement   ntext  NULL, " & vbCrLf & _
                            "TotalDesignerHeight int NOT NULL, " & vbCrLf & _
                            "TotalSections int NOT NULL, " & vbCrLf & _
                            "ReportOwner_Id int null, " & vbCrLf & _
                            "PRIMARY KEY (Report_Id)  " & vbCrLf & _
                            " )"

            rmCmd.CommandText = rmSQL
            ' If this create succeeds but the index below fails, Reports remains without UniqueKey
            ' while the step still reports failure.
            rmCmd.Execute()

            ' The same report file can be stored once per revision number; loading it again at the
            ' same revision is rejected as a duplicate.
            rmSQL = "   CREATE UNIQUE INDEX UniqueKey " & vbCrLf & _
                                    " ON Reports " & vbCrLf & _
                                    " (      ReportFileName ASC, " & vbCrLf & _
                                    "         RevisionNumber Asc " & vbCrLf & _
                                    " )"

            rmCmd.CommandText = rmSQL
            ' The index is built while Reports is empty, so it cannot fail on rows that already
            ' break it.
            rmCmd.Execute()
            ' False is the success value that the caller's If treats as "no error".
            Return (False)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createReportTable.")
            ' True stops the build in CreateRptDatabase in the same way that 1 does for the other
            ' steps.
            Return (True)
        End Try

    End Function

    ''' <summary>
    ''' Report_Statistics is the table that the metrics views join to Reports.
    ''' </summary>
    Private Function createReportStatsTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create ReportStats Table ")

        Try

            ' The primary key on Report_Id allows one statistics row per report.
            rmSQL = "CREATE TABLE  Report_Statistics ( " & vbCrLf & _
                                        " Report_Id   int  NOT NULL, " & vbCrLf & _
                                        " Created   datetime  NOT NULL, " & vbCrLf & _
                                        " lastPrinted   datetime  NOT NULL, " & vbCrLf & _
                                        " lastSaved   datetime  NOT NULL, " & vbCrLf & _
                                        " lastSavedBy   varchar (255)  NOT NULL, " & vbCrLf & _
                                        " revisionNumber   int  NOT NULL, " & vbCrLf & _
                                        " totalEditTime   varchar (255) NOT NULL, " & vbCrLf & _
                                        " CRVersion   varchar (255) NOT NULL, " & vbCrLf & _
                                        "PRIMARY KEY (Report_Id) " & vbCrLf & _
                                        ") "

            rmCmd.CommandText = rmSQL
            ' Every date column is NOT NULL, so an insert must supply lastPrinted as well as
            ' Created and lastSaved.
            rmCmd.Execute()

            ' ON DELETE CASCADE removes the statistics row together with its report. The same
            ' pattern is used for every other table keyed to Reports.
            rmSQL = "ALTER TABLE Report_Statistics " & vbCrLf & _
                                   " ADD CONSTRAINT FK_Stats_Reports  " & vbCrLf & _
                                    " FOREIGN KEY (Report_Id) REFERENCES Reports (Report_Id)  ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Created after the table so the table exists when the constraint is attached. If this
            ' fails, the table remains without its foreign key.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createReportStatsTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' Printer stores driver and paper settings, with every column except Report_Id nullable.
    ''' </summary>
    Private Function createPrinterTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create Printer Table ")

        Try

            rmSQL = "CREATE TABLE Printer ( " & vbCrLf & _
                                    " Report_Id   int  NOT NULL, " & vbCrLf & _
                                    " Driver      varchar (255) NULL, " & vbCrLf & _
                                    " PaperOrientation   varchar (255) NULL, " & vbCrLf & _
                                    " PaperSize   varchar (255) NULL, " & vbCrLf & _
                                    " PaperSource varchar (255) NULL, " & vbCrLf & _
                                    " PortName    varchar (255) NULL, " & vbCrLf & _
                                    " PrinterDuplex   varchar (255) NULL, " & vbCrLf & _
                                    " PrinterName varchar (255) NULL, " & vbCrLf & _
                                    " ContentHeight float NULL, " & vbCrLf & _
                                    " ContentWidth float  NULL, " & vbCrLf & _
                                    " ContentHeighttwips int NULL, " & vbCrLf & _
                                    " ContentWidthTwips int  NULL, " & vbCrLf & _
                                    " PRIMARY KEY (Report_Id) " & vbCrLf & _
                                    ") "

            rmCmd.CommandText = rmSQL
            ' The primary key is Report_Id, so a second printer row for the same report is
            ' rejected.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE Printer " & vbCrLf & _
                                   " ADD CONSTRAINT FK_Printer_Reports  " & vbCrLf & _
                                    " FOREIGN KEY (Report_Id) REFERENCES Reports (Report_Id)  ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' The cascade removes the printer row when its report is deleted.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createPrinterTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' Servers gets a database-assigned server_Id, which Tables and Databases store without a
    ''' foreign key.
    ''' </summary>
    Private Function createDatabaseServerTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create Servers Table ")

        Try

            ' Brackets keep Name a plain column name in the DDL. server_Id is assigned by the
            ' database, not by the caller.
            rmSQL = "CREATE TABLE  Servers ( " & vbCrLf & _
                                        " Report_Id     int  NOT NULL, " & vbCrLf & _
                                        " server_Id     int  NOT NULL IDENTITY, " & vbCrLf & _
                                        " [Name]    varchar (255)  NULL, " & vbCrLf & _
                                        " displayName    varchar (255)  NULL, " & vbCrLf & _
                                        " Kind    varchar (255)  NULL, " & vbCrLf & _
                                        " connectionString text  NULL, " & vbCrLf & _
                                        " PRIMARY KEY (server_Id) " & vbCrLf & _
                                        ") "

            rmCmd.CommandText = rmSQL
            ' connectionString uses the text type, so values longer than 255 characters fit.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE Servers " & vbCrLf & _
                                   " ADD CONSTRAINT FK_Servers_Reports  " & vbCrLf & _
                                    " FOREIGN KEY (Report_Id) REFERENCES Reports (Report_Id)  ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Attaching the key to Reports means that deleting a report removes its server rows.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createDatabaseServerTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' Databases has an identity key of its own and records which server it belongs to only by
    ''' value.
    ''' </summary>
    Private Function createDatabaseTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create Database Table ")

        Try

            rmSQL = "CREATE TABLE  Databases ( " & vbCrLf & _
                                        " Report_Id     int  NOT NULL, " & vbCrLf & _
                                        " server_Id      int NOT NULL, " & vbCrLf & _
                                        " database_Id    int NOT NULL IDENTITY, " & vbCrLf & _
                                        " Name   varchar (255)  NULL, " & vbCrLf & _
                                        " Kind     varchar (255)  NULL, " & vbCrLf & _
                                        " PRIMARY KEY (database_Id) " & vbCrLf & _
                                        ") "

            rmCmd.CommandText = rmSQL
            ' Name and Kind are nullable, so a row needs only Report_Id and server_Id from the
            ' caller.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE Databases " & vbCrLf & _
                    " ADD CONSTRAINT FK_Database_Reports  " & vbCrLf & _
                    " FOREIGN KEY (Report_Id) REFERENCES Reports (Report_Id)  ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Like the other per-report tables, this one cascades from Reports.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createDatabaseTable.")
            Return (1)
        End Try

    End Function


    ''' <summary>
    ''' This is the only create step declared Public, so code outside the class can call it. It then
    ''' runs on whatever connection rmCmd currently has.
    ''' </summary>
    Public Function createDatabaseTablesTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create DatabaseTables Table ")

        Try

            ' Table_Id is not an identity, so the caller supplies it and it only needs to be
            ' unique within a report.
            rmSQL = "CREATE TABLE  Tables ( " & vbCrLf & _
                                        " Report_Id   int  NOT NULL, " & vbCrLf & _
                                        " server_Id   int  NULL, " & vbCrLf & _
                                        " Table_Id   int  not NULL, " & vbCrLf & _
                                       " ConnectBufferString  TEXT  null,  " & vbCrLf & _
                                        " DatabaseType  varchar  (255) NULL,  " & vbCrLf & _
                                        " DescriptiveName  varchar  (255)  NULL, " & vbCrLf & _
                                        " DllName  varchar  (255) NULL, " & vbCrLf & _
                                        " Location  varchar  (255) NULL, " & vbCrLf & _
                                        " Name  varchar  (255) NULL, " & vbCrLf & _
                                        " PRIMARY KEY (Report_ID, Table_Id) " & vbCrLf & _
                                        ") "

            rmCmd.CommandText = rmSQL
            ' ConnectBufferString is TEXT, so long connection details fit without truncation.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE Tables " & vbCrLf & _
                    " ADD CONSTRAINT FK_Tables_Reports  " & vbCrLf & _
                    " FOREIGN KEY (Report_Id) REFERENCES Reports (Report_Id)  ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' The cascade from Reports removes a report's tables, and through their own cascading
            ' keys the DatabaseFields and TableLinks rows that point at them.
            rmCmd.Execute()

            ' Upgrade steps 5.2.2 and 5.2.3 drop and recreate this index by the name PrimaryKey,
            ' so the name has to stay as it is.
            rmSQL = "   CREATE UNIQUE INDEX PrimaryKey " & vbCrLf & _
                 " ON Tables " & vbCrLf & _
                 " (      Report_Id , " & vbCrLf & _
                 "        Name " & vbCrLf & _
                 " )"

            rmCmd.CommandText = rmSQL
            ' As built here, the index allows only one table per Name within a report. The 5.2.x
            ' upgrade steps later replace this rule.
            rmCmd.Execute()

            ' All three statements have to succeed for this step to return 0.
            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createDatabaseTablesTable.")
            Return (1)
        End Try

    End Function

    Private Function createDatabaseConnPropertiesTable() As Integer

    End Function


    ''' <summary>
    ''' Fields is the common parent row for every kind of field that the detail tables describe.
    ''' </summary>
    Private Function createFieldsTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create Fields Table ")

        Try

            ' Field_Id is supplied by the caller and is unique only within a report. The detail
            ' tables reference this key in its (Field_Id, Report_Id) column order.
            rmSQL = "CREATE TABLE  Fields ( " & vbCrLf & _
                                    " Field_Id int NOT NULL, " & vbCrLf & _
                                    " Report_Id int NOT NULL, " & vbCrLf & _
                                    " Name varchar(255) NOT NULL, " & vbCrLf & _
                                    " Kind varchar(255) NOT NULL, " & vbCrLf & _
                                    " PRIMARY KEY (Field_Id, Report_Id) " & vbCrLf & _
                                    ")"

            rmCmd.CommandText = rmSQL
            ' Kind is varchar here, although the 5.1.1 cross-reference view compares it with
            ' numbers.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE Fields " & vbCrLf & _
                    " ADD CONSTRAINT FK_Fields_Reports  " & vbCrLf & _
                    " FOREIGN KEY (Report_Id) REFERENCES Reports (Report_Id)  ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting a report removes its fields, and through their cascading keys most rows in
            ' the field-detail tables.
            rmCmd.Execute()

            ' Within a report, field names must be unique under this index. Upgrade step 5.2.4
            ' drops it by this name and rebuilds it on different columns.
            rmSQL = "   CREATE UNIQUE INDEX IDX_Report_Id_Name " & vbCrLf & _
                     " ON Fields " & vbCrLf & _
                     " (      Report_Id , " & vbCrLf & _
                     "         Name  " & vbCrLf & _
                     " )"

            rmCmd.CommandText = rmSQL
            ' Because the index is unique on (Report_Id, Name), loading two fields with the same
            ' name into one report fails until the 5.2.4 step replaces it.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createFieldsTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' DatabaseFields describes each column a report reads, tied to the Tables row it comes from.
    ''' </summary>
    Private Function createDatabaseTableFieldsTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create DatabaseFields Table ")

        Try

            rmSQL = "CREATE TABLE  DatabaseFields ( " & vbCrLf & _
                                        " Field_Id   int  NOT NULL, " & vbCrLf & _
                                        " Report_Id   int  NOT NULL, " & vbCrLf & _
                                        " Table_Id   int  NOT NULL, " & vbCrLf & _
                                        " DatabaseFieldDisplayName   varchar (255) NOT NULL, " & vbCrLf & _
                                        " DatabaseFieldName   varchar (255) NOT NULL, " & vbCrLf & _
                                        " Name   varchar (255) NOT NULL, " & vbCrLf & _
                                        " NumberOfBytes   int  NOT NULL, " & vbCrLf & _
                                        " TableAliasName   varchar (255) NOT NULL, " & vbCrLf & _
                                        " ValueType   varchar (255) NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY (Report_Id ," & vbTab & "Field_Id )  " & vbCrLf & _
                                        ")"

            rmCmd.CommandText = rmSQL
            ' The primary key lists Report_Id first. FieldLinks and BlobObjects refer to it in
            ' that (Report_Id, Field_Id) order.
            rmCmd.Execute()

            ' The composite key has to match the primary key of Tables, so a database field can
            ' only point at a table of its own report.
            rmSQL = "ALTER TABLE DatabaseFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_DatabaseFields_Tables  " & vbCrLf & _
                    " FOREIGN KEY (Report_Id, Table_Id) REFERENCES Tables (Report_Id, Table_Id) ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting a Tables row removes its database fields, and through FieldLinks and
            ' BlobObjects the rows that point at those fields.
            rmCmd.Execute()

            ' The primary key already makes (Report_Id, Field_Id) unique, so this index can never
            ' reject a row that the key accepts.
            rmSQL = "   CREATE UNIQUE INDEX IDX_Field_Id_Table_Id " & vbCrLf & _
                  " ON DatabaseFields " & vbCrLf & _
                  " (      Field_Id , " & vbCrLf & _
                  "         Table_Id, " & vbCrLf & _
                  "         Report_Id Asc " & vbCrLf & _
                  " )"

            rmCmd.CommandText = rmSQL
            ' If this index fails, the table and its foreign key remain, but the step returns 1
            ' and the build stops.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createDatabaseTableFieldsTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' TableLinks records joins between two tables of the same report. link_Id is assigned by the
    ''' database.
    ''' </summary>
    Private Function createDatabaseTableLinksTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create TableLinks Table ")

        Try

            rmSQL = "CREATE TABLE  TableLinks ( " & vbCrLf & _
                                        vbTab & "Report_Id int NOT NULL, " & vbCrLf & _
                                        vbTab & "link_Id int  NOT NULL IDENTITY, " & vbCrLf & _
                                        vbTab & "SourceTable_Id int NOT NULL, " & vbCrLf & _
                                        vbTab & "DestinationTable_Id int NOT NULL, " & vbCrLf & _
                                        vbTab & "JoinType varchar(255) NOT NULL, " & vbCrLf & _
                                        vbTab & "LookupType varchar(255) NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY (link_Id) " & vbCrLf & _
                                        ") "

            rmCmd.CommandText = rmSQL
            ' JoinType and LookupType are stored as text, both NOT NULL.
            rmCmd.Execute()


            ' Two keys from the same table to Tables tie both link ends to tables of the same
            ' report, and deleting either table removes the link.
            rmSQL = "ALTER TABLE TableLinks " & vbCrLf & _
                                    " ADD CONSTRAINT FK_Tables_Links1  " & vbCrLf & _
                                    " FOREIGN KEY (Report_Id, SourceTable_Id) REFERENCES Tables (Report_Id, Table_Id)  ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' The source side of every link must name an existing table of the same report.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE TableLinks " & vbCrLf & _
                                    " ADD CONSTRAINT FK_Tables_Links2  " & vbCrLf & _
                                    " FOREIGN KEY (Report_Id, DestinationTable_Id) REFERENCES Tables (Report_Id, Table_Id)  ON DELETE CASCADE"

            rmCmd.CommandText = rmSQL
            ' The destination side is checked the same way, so both link ends belong to one
            ' report.
            rmCmd.Execute()

            rmSQL = "   CREATE UNIQUE INDEX IDX_Report_Id_link_Id " & vbCrLf & _
                    " ON TableLinks " & vbCrLf & _
                    " (      Report_Id , " & vbCrLf & _
                    "         Link_Id " & vbCrLf & _
                    " )"

            rmCmd.CommandText = rmSQL
            ' If any of the two indexes fails, the step returns 1 with the table and its keys
            ' already in place.
            rmCmd.Execute()

            ' link_Id is an identity column, so this index and the one above only repeat the
            ' uniqueness of the primary key.
            rmSQL = "   CREATE UNIQUE INDEX PrimaryKey " & vbCrLf & _
                    " ON TableLinks " & vbCrLf & _
                    " (    Link_Id " & vbCrLf & _
                    " )"

            rmCmd.CommandText = rmSQL
            rmCmd.Execute()
            ' Six statements succeeded when this line is reached.
            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createDatabaseTableLinksTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' FieldLinks lists the field pairs that make up one table link.
    ''' </summary>
    Private Function createDatabaseTableLinkFieldsTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create DatabaseTableLinkFields Table")

        Try

            ' The primary key allows one link to pair several source and destination fields. Rows
            ' are tied to DatabaseFields, not to TableLinks.
            rmSQL = "CREATE TABLE  FieldLinks ( " & vbCrLf & _
                                        " Link_Id int NOT NULL, " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " SourceField_Id int NOT NULL, " & vbCrLf & _
                                        " DestinationField_Id int NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY (Link_Id, SourceField_Id, DestinationField_Id)  " & vbCrLf & _
                                        ") "

            rmCmd.CommandText = rmSQL
            ' Link_Id is not checked against TableLinks, so a field pair can refer to a link id
            ' that does not exist.
            rmCmd.Execute()

            ' Both ends must exist in DatabaseFields of the same report, and deleting either field
            ' deletes the pair.
            rmSQL = "ALTER TABLE FieldLinks " & vbCrLf & _
                    " ADD CONSTRAINT FK_LinkFields_DatabaseFields1  " & vbCrLf & _
                    " FOREIGN KEY (Report_Id, SourceField_Id) REFERENCES DatabaseFields (Report_Id, Field_Id) ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' The source field must exist in DatabaseFields for the same report.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE FieldLinks " & vbCrLf & _
                    " ADD CONSTRAINT FK_LinkFields_DatabaseFields2  " & vbCrLf & _
                    " FOREIGN KEY (Report_Id, DestinationField_Id) REFERENCES DatabaseFields (Report_Id, Field_Id) ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' The destination field is checked in the same way. Deleting either field deletes the
            ' pair.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createDatabaseTableLinkFieldsTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' ParameterFields holds the settings of each parameter field, with a row per field in a
    ''' report.
    ''' </summary>
    Private Function createParametersTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create ParameterFieldss Table")

        Try

            rmSQL = "CREATE TABLE  ParameterFields ( " & vbCrLf & _
                                        " Report_Id   int  NOT NULL, " & vbCrLf & _
                                        " Field_Id   int  NOT NULL, " & vbCrLf & _
                                        " Name   varchar (255) NOT NULL, " & vbCrLf & _
                                        " ParameterFieldName   varchar (255) NOT NULL, " & vbCrLf & _
                                        " ParameterType   varchar (255) NOT NULL, " & vbCrLf & _
                                        " Prompt   varchar (255) NOT NULL, " & vbCrLf & _
                                        " DisallowEditing   bit  NOT NULL, " & vbCrLf & _
                                        " DiscreteOrRangeKind   varchar (255) NOT NULL, " & vbCrLf & _
                                        " EditMask   varchar (255) NOT NULL, " & vbCrLf & _
                                        " EnableExclusiveGroup   bit  NOT NULL, " & vbCrLf & _
                                        " EnableMultipleValues   bit  NOT NULL, " & vbCrLf & _
                                        " EnableNullValue   bit  NOT NULL, " & vbCrLf & _
                                        " EnableRangeLimit   bit  NOT NULL, " & vbCrLf & _
                                        " EnableShowDescriptionOnly   bit  NOT NULL, " & vbCrLf & _
                                        " EnableSortBasedOnDesc   bit  NOT NULL, " & vbCrLf & _
                                        " GroupNumber   int  NOT NULL, " & vbCrLf & _
                                        " IsCurrentValueSet   bit  NOT NULL, " & vbCrLf & _
                                        " IsDefaultValueSet   bit  NOT NULL, " & vbCrLf & _
                                        " Kind   varchar (255) NOT NULL, " & vbCrLf & _
                                        " MaximumValue   varchar (255) NOT NULL, " & vbCrLf & _
                                        " MinimumValue   varchar (255) NOT NULL, " & vbCrLf & _
                                        " NeedsCurrentValue   bit  NOT NULL, " & vbCrLf & _
                                        " NumberOfBytes   int  NOT NULL, " & vbCrLf & _
                                        " NumberOfCurrentRanges   int  NOT NULL, " & vbCrLf & _
                                        " NumberOfCurrentValues   int  NOT NULL, " & vbCrLf & _
                                        " NumberOfDefaultValues   int  NOT NULL, " & vbCrLf & _
                                        " PicklistSortMethod   varchar (255) NOT NULL, " & vbCrLf & _
                                        " PlaceInGroup   bit  NOT NULL, " & vbCrLf & _
                                        " ReportName   varchar (255) NOT NULL, " & vbCrLf & _
                                        " ValueType   varchar (255) NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY ( Report_Id , Field_Id) " & vbCrLf & _
                                        ") "

            rmCmd.CommandText = rmSQL
            ' Every column except the key is NOT NULL, so an insert must supply values, such as
            ' empty strings, for unused settings.
            rmCmd.Execute()

            ' The referenced columns follow the key order of Fields, (Field_Id, Report_Id).
            rmSQL = "ALTER TABLE ParameterFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_ParemeterFields_Fields1  " & vbCrLf & _
                    " FOREIGN KEY (Field_Id, Report_Id) REFERENCES Fields (Field_Id,Report_Id) ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the Fields row for a parameter removes its settings row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createParametersTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' Export_Options stores a report's export destination and format settings in a single row.
    ''' </summary>
    Private Function createExportOptionsTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create ExportOptions Table")

        Try

            rmSQL = "CREATE TABLE  Export_Options ( " & vbCrLf & _
                                    " Report_Id   int  NOT NULL, " & vbCrLf & _
                                    " ApplicationFileName   varchar (255) NOT NULL, " & vbCrLf & _
                                    " CharFieldDelimeter   varchar (255) NOT NULL, " & vbCrLf & _
                                    " CharStringDelimeter   varchar (255) NOT NULL, " & vbCrLf & _
                                    " DestinationDllName   varchar (255) NOT NULL, " & vbCrLf & _
                                    " DestinationType   varchar (255) NOT NULL, " & vbCrLf & _
                                    " DiskFileName   varchar (255) NOT NULL, " & vbCrLf & _
                                    " ExcelAreaGroupNumber   int  NOT NULL, " & vbCrLf & _
                                    " ExcelAreaKind   varchar (255) NOT NULL, " & vbCrLf & _
                                    " ExcelConstantColumnWidth   int  NOT NULL, " & vbCrLf & _
                                    " ExcelConvertDateToString   bit  NOT NULL, " & vbCrLf & _
                                    " ExcelExportAllPages   bit  NOT NULL, " & vbCrLf & _
                                    " ExcelFirstPageNumber   int  NOT NULL, " & vbCrLf & _
                                    " ExcelLastPageNumber   int  NOT NULL, " & vbCrLf & _
                                    " ExcelPageBreaks   bit  NOT NULL, " & vbCrLf & _
                                    " ExcelTabHasColumnHeadings   bit  NOT NULL, " & vbCrLf & _
                                    " ExcelUseConstantColumnWidth   bit  NOT NULL, " & vbCrLf & _
                                    " ExcelUseTabularFormat   bit  NOT NULL, " & vbCrLf & _
                                    " ExcelUseWorksheetFunctions   bit  NOT NULL, " & vbCrLf & _
                                    " ExchangeDestinationType   varchar (255) NOT NULL, " & vbCrLf & _
                                    " ExchangeFolderPath   varchar (255) NOT NULL, " & vbCrLf & _
                                    " ExchangePassword   varchar (255) NOT NULL, " & vbCrLf & _
                                    " ExchangePathHasColumnHeadings   bit  NOT NULL, " & vbCrLf & _
                                    " ExchangeProfile   varchar (255) NOT NULL, " & vbCrLf & _
                                    " FormatDllName   varchar (255) NOT NULL, " & vbCrLf & _
                                    " FormatType   varchar (255) NOT NULL, " & vbCrLf & _
                                    " HTMLEnableSeparatePages   bit  NOT NULL, " & vbCrLf & _
                                    " HTMLFileName   varchar (255) NOT NULL, " & vbCrLf & _
                                    " HTMLHasPageNavigator   bit  NOT NULL, " & vbCrLf & _
                                    " LotusDominoComments   varchar (255) NOT NULL, " & vbCrLf & _
                                    " LotusDominoDatabaseName   varchar (255) NOT NULL, " & vbCrLf & _
                                    " LotusNotesFormName   varchar (255) NOT NULL, " & vbCrLf & _
                                    " MailBccList   varchar (255) NOT NULL, " & vbCrLf & _
                                    " MailCcList   varchar (255) NOT NULL, " & vbCrLf & _
                                    " MailMessage   varchar (255) NOT NULL, " & vbCrLf & _
                                    " MailSubject   varchar (255) NOT NULL, " & vbCrLf & _
                                    " MailToList   varchar (255) NOT NULL, " & vbCrLf & _
                                    " MailUserName   varchar (255) NOT NULL, " & vbCrLf & _
                                    " NumberOfLinesPerPage   int  NOT NULL, " & vbCrLf & _
                                    " ODBCDataSourceName   varchar (255) NOT NULL, " & vbCrLf & _
                                    " ODBCDataSourcePassword   varchar (255) NOT NULL, " & vbCrLf & _
                                    " ODBCDataSourceUserID   varchar (255) NOT NULL, " & vbCrLf & _
                                    " ODBCExportTableName   varchar (255) NOT NULL, " & vbCrLf & _
                                    " PDFExportAllPages   bit  NOT NULL, " & vbCrLf & _
                                    " PDFFirstPageNumber   int  NOT NULL, " & vbCrLf & _
                                    " PDFLastPageNumber   int  NOT NULL, " & vbCrLf & _
                                    " RTFExportAllPages   bit  NOT NULL, " & vbCrLf & _
                                    " RTFFirstPageNumber   int  NOT NULL, " & vbCrLf & _
                                    " RTFLastPageNumber   int  NOT NULL, " & vbCrLf & _
                                    " UseDefaultCharactersPerInch   bit  NOT NULL, " & vbCrLf & _
                                    " UserDefinedCharactersPerInch   int  NOT NULL, " & vbCrLf & _
                                    " UseReportDateFormat   bit  NOT NULL, " & vbCrLf & _
                                    " UseReportNumberFormat   bit  NOT NULL, " & vbCrLf & _
                                    " WORDWExportAllPages   bit  NOT NULL, " & vbCrLf & _
                                    " WORDWFirstPageNumber   int  NOT NULL, " & vbCrLf & _
                                    " WORDWLastPageNumber   int  NOT NULL, " & vbCrLf & _
                                    " XMLAllowMultipleFiles   bit  NOT NULL, " & vbCrLf & _
                                    " XMLFileName   varchar (255) NOT NULL, " & vbCrLf & _
                                    " PRIMARY KEY (Report_Id)  " & vbCrLf & _
                                    ") "

            rmCmd.CommandText = rmSQL
            ' Almost every column is NOT NULL, so an insert must supply values even for export
            ' formats the report does not use.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE Export_Options " & vbCrLf & _
                    " ADD CONSTRAINT FK_ExportOptions_Reports  " & vbCrLf & _
                    " FOREIGN KEY (Report_Id) REFERENCES Reports (Report_Id)  ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' The cascade removes the export options row together with its report.
            rmCmd.Execute()

            Return (0)

        Catch
            ' The caption names the step as it stands in the code; the message text itself comes
            ' from ErrorToString.
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createPrinterTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' FormulaFields stores each formula's text next to its Fields row.
    ''' </summary>
    Private Function createFormulaFieldsTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create FormulaFields Table")

        Try

            rmSQL = "CREATE TABLE  FormulaFields ( " & vbCrLf & _
                                   " Field_Id   int  NOT NULL, " & vbCrLf & _
                                   " Report_Id   int  NOT NULL, " & vbCrLf & _
                                   " Name   varchar (255) NOT NULL, " & vbCrLf & _
                                   " FieldName   varchar (255) NOT NULL, " & vbCrLf & _
                                   " Kind   varchar (255) NOT NULL, " & vbCrLf & _
                                   " NumberOfBytes   int  NOT NULL, " & vbCrLf & _
                                   " ValueType   varchar (255) NOT NULL, " & vbCrLf & _
                                   " FormulaText   ntext  NULL, " & vbCrLf & _
                                   "  PRIMARY KEY (Field_Id, Report_Id) " & vbCrLf & _
                                   " ) "

            rmCmd.CommandText = rmSQL
            ' FormulaText is ntext and nullable, so an empty formula can be stored as null.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE FormulaFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_FormulaFields_Fields  " & vbCrLf & _
                    " FOREIGN KEY (Field_Id, Report_Id) REFERENCES Fields (Field_Id, Report_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the parent field removes the formula row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createFormulaFieldsTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' GroupNameFields describes the group name fields of a report.
    ''' </summary>
    Private Function createGroupNameFields() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create GroupName Fields")

        Try

            rmSQL = "CREATE TABLE  GroupNameFields ( " & vbCrLf & _
                                        " Field_Id   int  NOT NULL, " & vbCrLf & _
                                        " Report_Id   int  NOT NULL, " & vbCrLf & _
                                        " Name   varchar (255) NOT NULL, " & vbCrLf & _
                                        " GroupNameConditionFormula   varchar (255) NOT NULL, " & vbCrLf & _
                                        " GroupNameFieldName   varchar (255) NOT NULL, " & vbCrLf & _
                                        " GroupNumber   int  NOT NULL, " & vbCrLf & _
                                        " NumberOfBytes   int  NOT NULL, " & vbCrLf & _
                                        " ValueType   varchar (255) NOT NULL, " & vbCrLf & _
                                        "  PRIMARY KEY (Field_Id, Report_Id) " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' GroupNameConditionFormula is varchar(255), so longer condition text does not fit
            ' here.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE GroupNameFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_GroupNameFields_Reports  " & vbCrLf & _
                    " FOREIGN KEY (Report_Id) REFERENCES Reports (Report_Id) ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' This key cascades from Reports. The key added next, to Fields, does not cascade.
            rmCmd.Execute()

            ' This second key has no cascade, so a Fields row cannot be deleted on its own while a
            ' group row refers to it. Deleting the report removes both rows through the cascading
            ' keys.
            rmSQL = "ALTER TABLE GroupNameFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_GroupNameFields_Fields   " & vbCrLf & _
                    " FOREIGN KEY (Field_Id, Report_Id) REFERENCES Fields (Field_Id, Report_Id)  "

            rmCmd.CommandText = rmSQL
            ' With this key, a GroupNameFields row can only refer to a field that exists in the
            ' same report.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createGroupNameFields.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' SortFields records each sort field with its direction. Its id is assigned by the database.
    ''' </summary>
    Private Function createSortFields() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create SortFields Table")

        Try

            ' SortField_Id is assigned by the database; GroupSortFields and RecordSortFields refer
            ' to it.
            rmSQL = "CREATE TABLE  SortFields ( " & vbCrLf & _
                                        " SortField_Id   int   NOT NULL IDENTITY, " & vbCrLf & _
                                        " Report_Id   int  NOT NULL, " & vbCrLf & _
                                        " Field_Id   int  NOT NULL, " & vbCrLf & _
                                        " SortDirection   varchar (255) NOT NULL, " & vbCrLf & _
                                        "  PRIMARY KEY (SortField_Id) " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' Field_Id and Report_Id have no uniqueness of their own, so the same field can appear
            ' in more than one sort row.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE SortFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_SortFields_Fields   " & vbCrLf & _
                    " FOREIGN KEY (Field_Id, Report_Id) REFERENCES Fields (Field_Id, Report_Id) ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the sorted field removes its sort row, and through the cascades below its
            ' group and record sort entries.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createSortFields.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' GroupSortFields lists which sort rows of a report are group sorts.
    ''' </summary>
    Private Function createGroupSortFields() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create GroupSortFields Table")

        Try

            rmSQL = "CREATE TABLE  GroupSortFields ( " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " SortField_Id int NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Report_Id,SortField_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' The key (Report_Id, SortField_Id) lets a sort row appear once per report in this
            ' list.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE GroupSortFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_GroupSortFields_Reports  " & vbCrLf & _
                    " FOREIGN KEY (Report_Id) REFERENCES Reports (Report_Id) ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting a report removes its rows here directly, without going through SortFields.
            rmCmd.Execute()

            ' A sort field row is deleted from this list when its SortFields row is deleted.
            rmSQL = "ALTER TABLE GroupSortFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_GroupSortFields_SortFields   " & vbCrLf & _
                    " FOREIGN KEY (SortField_Id) REFERENCES SortFields (SortField_Id) ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createGroupSortFields.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' RecordSortFields mirrors GroupSortFields for record-level sorting.
    ''' </summary>
    Private Function createRecordSortFields() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create RecordSortFields Table")

        Try

            rmSQL = "CREATE TABLE  RecordSortFields ( " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " SortField_Id int NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Report_Id,SortField_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' The same key layout as GroupSortFields: one entry per sort row per report.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE RecordSortFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_RecordSortFields_Reports  " & vbCrLf & _
                    " FOREIGN KEY (Report_Id) REFERENCES Reports (Report_Id) ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            rmCmd.Execute()

            rmSQL = "ALTER TABLE RecordSortFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_RecordSortFields_SortFields   " & vbCrLf & _
                    " FOREIGN KEY (SortField_Id) REFERENCES SortFields (SortField_Id) ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' The cascade removes the entry when its SortFields row is deleted.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createRecordSortFields.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' SQLExpressionFields stores the SQL expression text of each such field.
    ''' </summary>
    Private Function createSQLExpressionFields() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create SQLExpressionFields Table")

        Try

            rmSQL = "CREATE TABLE  SQLExpressionFields ( " & vbCrLf & _
                                        " Field_Id   int  NOT NULL, " & vbCrLf & _
                                        " Report_Id   int  NOT NULL, " & vbCrLf & _
                                        " Name   varchar (255) NOT NULL, " & vbCrLf & _
                                        " SQLExpressionFieldName   varchar (255) NOT NULL, " & vbCrLf & _
                                        " ExpressionText   text NOT NULL, " & vbCrLf & _
                                        " NumberOfBytes   int  NOT NULL, " & vbCrLf & _
                                        " ValueType   varchar (255) NOT NULL, " & vbCrLf & _
                                        " Kind   varchar (255) NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Field_Id, Report_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' ExpressionText is text and NOT NULL, so even an empty expression needs a value.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE SQLExpressionFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_SQLExpressionFields_Fields   " & vbCrLf & _
                    " FOREIGN KEY (Field_Id, Report_Id) REFERENCES Fields (Field_Id, Report_Id) ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the parent field removes the expression row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createSQLExpressionFields.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' SummaryFields describes summary fields, including whether each belongs to a cross-tab.
    ''' </summary>
    Private Function createSummaryFields() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create SummaryFields Table")

        Try

            rmSQL = "CREATE TABLE  SummaryFields ( " & vbCrLf & _
                                        " Field_Id int NOT NULL, " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " Name varchar(255) NOT NULL, " & vbCrLf & _
                                        " SummarizedField_Id int NOT NULL, " & vbCrLf & _
                                        " SecondarySummarizedField_Id int NULL, " & vbCrLf & _
                                        " HeirarchicalSummaryType varchar(255) NOT NULL, " & vbCrLf & _
                                        " NumberOfBytes int NOT NULL, " & vbCrLf & _
                                        " ValueType varchar(255) NOT NULL, " & vbCrLf & _
                                        " SummaryType varchar(255) NOT NULL, " & vbCrLf & _
                                        " SummaryOperationParameter int NOT NULL, " & vbCrLf & _
                                        " Kind varchar(255) NOT NULL, " & vbCrLf & _
                                        " ForCrossTab bit NOT NULL, " & vbCrLf & _
                                        " HeaderAreaId int NULL, " & vbCrLf & _
                                        " FooterAreaId int NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Field_Id, Report_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' HeaderAreaId and FooterAreaId are nullable and not tied to Areas.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE SummaryFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_SummaryFields_Fields1   " & vbCrLf & _
                    " FOREIGN KEY (Field_Id, Report_Id) REFERENCES Fields (Field_Id, Report_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the Fields row of the summary removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createSummaryFields.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' RunningTotalFields stores the evaluate and reset conditions of each running total.
    ''' </summary>
    Private Function createRunningTotalFields() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create RunningTotalFields Table")

        Try

            rmSQL = "CREATE TABLE  RunningTotalFields ( " & vbCrLf & _
                                        " Field_Id int NOT NULL, " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " Name varchar(255) NOT NULL, " & vbCrLf & _
                                        " RunningTotalFieldName varchar(255) NOT NULL, " & vbCrLf & _
                                        " SecondarySummarizedField_Id int NULL, " & vbCrLf & _
                                        " SummarizedField_Id int NULL, " & vbCrLf & _
                                        " EvaluateCondition varchar(255) NOT NULL, " & vbCrLf & _
                                        " EvaluateConditionField_Id int NULL, " & vbCrLf & _
                                        " EvaluateConditionFormula ntext NULL, " & vbCrLf & _
                                        " EvaluateGroupNumber int NOT NULL, " & vbCrLf & _
                                        " HierarchicalSummaryType varchar(255) NOT NULL, " & vbCrLf & _
                                        " NumberOfBytes int NOT NULL, " & vbCrLf & _
                                        " ResetCondition varchar(255) NOT NULL, " & vbCrLf & _
                                        " ResetConditionField_Id int NULL, " & vbCrLf & _
                                        " ResetConditionFormula ntext NULL, " & vbCrLf & _
                                        " ResetGroupNumber int NOT NULL, " & vbCrLf & _
                                        " Kind varchar(255) NOT NULL, " & vbCrLf & _
                                        " ValueType varchar(255) NOT NULL, " & vbCrLf & _
                                        " SummaryType varchar(255) NOT NULL, " & vbCrLf & _
                                        " SummaryOperationParameter int NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Field_Id, Report_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' The condition formulas are ntext and nullable, while the condition kinds are NOT
            ' NULL strings.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE RunningTotalFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_RunningTotalFields_Fields1   " & vbCrLf & _
                    " FOREIGN KEY (Field_Id, Report_Id) REFERENCES Fields (Field_Id, Report_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' The cascade comes only from the running total's own Fields row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createRunningTotalFields.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' SpecialVarFields describes special variable fields.
    ''' </summary>
    Private Function createSpecialVarFields() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create SpecialVarFields Table")

        Try

            rmSQL = "CREATE TABLE  SpecialVarFields ( " & vbCrLf & _
                                        " Field_Id int NOT NULL, " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " Name ntext NULL, " & vbCrLf & _
                                        " SpecialVarType varchar(255) NOT NULL, " & vbCrLf & _
                                        " ValueType varchar(255) NOT NULL, " & vbCrLf & _
                                        " NumberOfBytes int NOT NULL, " & vbCrLf & _
                                        " Kind varchar(255) NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Field_Id, Report_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' Name is ntext and nullable here, unlike most other field tables, where Name is
            ' varchar NOT NULL.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE SpecialVarFields " & vbCrLf & _
                    " ADD CONSTRAINT FK_SpecialVarFields_Fields   " & vbCrLf & _
                    " FOREIGN KEY (Field_Id, Report_Id) REFERENCES Fields (Field_Id, Report_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the parent field removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createSpecialVarFields.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' Areas holds one row per report area with its page and suppression flags.
    ''' </summary>
    Private Function createAreasTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create Areas Table")

        Try

            ' Area_Id is supplied by the caller and is unique only within a report.
            rmSQL = "CREATE TABLE  Areas ( " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " Area_Id int NOT NULL, " & vbCrLf & _
                                        " Name varchar(255) NOT NULL, " & vbCrLf & _
                                        " Kind varchar(255) NOT NULL, " & vbCrLf & _
                                        " ClampPageFooter bit NOT NULL, " & vbCrLf & _
                                        " HideForDrillDown bit NOT NULL, " & vbCrLf & _
                                        " KeepTogether bit NOT NULL, " & vbCrLf & _
                                        " NewPageAfter bit NOT NULL, " & vbCrLf & _
                                        " NewPageBefore bit NOT NULL, " & vbCrLf & _
                                        " PrintAtBottomOfPage bit NOT NULL, " & vbCrLf & _
                                        " ResetPageNumberAfter bit NOT NULL, " & vbCrLf & _
                                        " Suppress bit NOT NULL, " & vbCrLf & _
                                        " VisibleRecordNumberPerPage varchar(255) NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Report_Id,Area_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' VisibleRecordNumberPerPage is stored as text, not as a number.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE Areas " & vbCrLf & _
                    " ADD CONSTRAINT FK_Areas_Reports   " & vbCrLf & _
                    " FOREIGN KEY ( Report_Id) REFERENCES Reports ( Report_Id)  ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting a report removes its areas, and through Sections and ReportObjects
            ' everything placed in them.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createAreasTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' Sections holds each section of an area with its size and page flags.
    ''' </summary>
    Private Function createSectionsTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create Sections Table")

        Try

            rmSQL = "CREATE TABLE  Sections ( " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " Area_Id int NOT NULL, " & vbCrLf & _
                                        " Section_Id int NOT NULL, " & vbCrLf & _
                                        " Name varchar(255) NOT NULL, " & vbCrLf & _
                                        " SectionFriendlyName varchar(255) NOT NULL, " & vbCrLf & _
                                        " SectionNumber int NOT NULL, " & vbCrLf & _
                                        " BackColor varchar(255) NOT NULL, " & vbCrLf & _
                                        " CssClass varchar(255) NOT NULL, " & vbCrLf & _
                                        " Height int NOT NULL, " & vbCrLf & _
                                        " Width int NOT NULL, " & vbCrLf & _
                                        " MinimumHeight int NOT NULL, " & vbCrLf & _
                                        " KeepTogether bit NOT NULL, " & vbCrLf & _
                                        " NewPageAfter bit NOT NULL, " & vbCrLf & _
                                        " NewPageBefore bit NOT NULL, " & vbCrLf & _
                                        " PrintAtBottom bit NOT NULL, " & vbCrLf & _
                                        " ResetPageNumAfter bit NOT NULL, " & vbCrLf & _
                                        " Suppress bit NOT NULL, " & vbCrLf & _
                                        " SuppressIfBlank bit NOT NULL, " & vbCrLf & _
                                        " UnderlaySection bit NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Report_Id,Area_Id, Section_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' Section_Id is part of a three-column key, so the same Section_Id may repeat in
            ' different areas.
            rmCmd.Execute()

            ' A section can exist only in an area of the same report, and deleting the area
            ' deletes its sections.
            rmSQL = "ALTER TABLE Sections " & vbCrLf & _
                    " ADD CONSTRAINT FK_Sections_Areas   " & vbCrLf & _
                    " FOREIGN KEY ( Report_Id,Area_Id) REFERENCES Areas ( Report_Id,Area_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            rmCmd.Execute()
            ' Two statements succeeded when this line is reached.
            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createSectionsTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' FieldObjects links a placed report object to the field it displays.
    ''' </summary>
    Private Function createFieldObjectTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create FieldObject Table")

        Try

            rmSQL = "CREATE TABLE  FieldObjects ( " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " ReportObject_Id int NOT NULL, " & vbCrLf & _
                                        " Field_Id int NOT NULL, " & vbCrLf & _
                                        " Name varchar(255) NOT NULL, " & vbCrLf & _
                                        " Kind varchar(255) NOT NULL, " & vbCrLf & _
                                        " SuppressIfZero bit NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' The key is (Report_Id, ReportObject_Id), so each report object shows at most one
            ' field.
            rmCmd.Execute()

            ' A field object must name an existing field of its own report, and it is removed with
            ' that field.
            rmSQL = "ALTER TABLE FieldObjects " & vbCrLf & _
                    " ADD CONSTRAINT FK_FieldObjects_Fields   " & vbCrLf & _
                    " FOREIGN KEY (Field_Id, Report_Id) REFERENCES fields (Field_Id, Report_Id)  ON DELETE CASCADE  "

            rmCmd.CommandText = rmSQL
            ' Both foreign keys of this table cascade, so the row goes away with either its field
            ' or its report object.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE FieldObjects " & vbCrLf & _
                    " ADD CONSTRAINT FK_FieldObjects_ReportObjects   " & vbCrLf & _
                    " FOREIGN KEY ( Report_Id, ReportObject_Id) REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' This key needs IDX_ReportObjects, which the text object step creates earlier in the
            ' build.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createFieldObjectTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' ConditionalFormulas stores formula text that can belong to an area, a section or an object.
    ''' </summary>
    Private Function createConditionalFormulasTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create ConditionalFormulas Table")

        Try

            rmSQL = "CREATE TABLE  ConditionalFormulas ( " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " ConditionalFormula_Id int NOT NULL, " & vbCrLf & _
                                        " Area_Id int NULL, " & vbCrLf & _
                                        " Section_Id int NULL, " & vbCrLf & _
                                        " ReportObject_Id int NULL, " & vbCrLf & _
                                        " Name varchar(255) NOT NULL, " & vbCrLf & _
                                        " FormulaText ntext NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Report_Id, ConditionalFormula_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' ConditionalFormula_Id is supplied by the caller and is unique only within a report.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE ConditionalFormulas " & vbCrLf & _
                    " ADD CONSTRAINT FK_ConditionalFormulas_Reports   " & vbCrLf & _
                    " FOREIGN KEY ( Report_Id) REFERENCES Reports ( Report_Id)  ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Only Reports is referenced, so deleting a section or an object leaves its
            ' conditional formulas in place.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createConditionalFormulasTable.")
            Return (1)
        End Try

    End Function


    ''' <summary>
    ''' ReportObjects holds every placed object of a report, whatever its kind.
    ''' </summary>
    Private Function createReportObjectsTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create ReportObjects Table")

        Try

            ' The primary key includes Area_Id; the unique index created in createTextObjectTable
            ' narrows ReportObject_Id to be unique per report.
            rmSQL = "CREATE TABLE  ReportObjects ( " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " Area_Id int NOT NULL, " & vbCrLf & _
                                        " Section_Id int NOT NULL, " & vbCrLf & _
                                        " ReportObject_Id int NOT NULL, " & vbCrLf & _
                                        " Kind varchar(255) NOT NULL, " & vbCrLf & _
                                        " LinkedURI varchar(255) NOT NULL, " & vbCrLf & _
                                        " Name ntext NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Report_Id,Area_Id, ReportObject_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' LinkedURI is NOT NULL, so objects without a link need an empty string.
            rmCmd.Execute()

            ' Deleting a section cascades to its objects and from there to every object and
            ' formatting table keyed to ReportObjects.
            rmSQL = "ALTER TABLE ReportObjects " & vbCrLf & _
                     " ADD CONSTRAINT FK_ReportObjects_Sections   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id,Area_Id, Section_Id) " & _
                     "REFERENCES sections ( Report_Id,Area_Id, Section_Id) ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' The key covers (Report_Id, Area_Id, Section_Id), matching the three-column primary
            ' key of Sections.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createReportObjectsTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' TextObjects stores the text of each text object.
    ''' </summary>
    Private Function createTextObjectTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create TextObject Table")

        Try


            rmSQL = "CREATE TABLE  TextObjects ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " Kind varchar(255) NOT NULL, " & vbCrLf & _
                            " Name ntext NULL, " & vbCrLf & _
                            " ObjectText ntext NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' ObjectText is ntext and nullable.
            rmCmd.Execute()

            ' This index sits on ReportObjects even though it is created in the TextObjects step.
            ' ReportObjects' primary key also contains Area_Id, so any foreign key that references
            ' ReportObjects by (Report_Id, ReportObject_Id) needs a unique index on exactly those
            ' two columns. This step must therefore run before every table below that points at
            ' ReportObjects. The index also makes ReportObject_Id unique within a report across
            ' all areas.
            rmSQL = "   CREATE UNIQUE INDEX IDX_ReportObjects " & vbCrLf & _
                         " ON ReportObjects " & vbCrLf & _
                         " (      Report_Id , " & vbCrLf & _
                         "         ReportObject_Id " & vbCrLf & _
                         " )"

            rmCmd.CommandText = rmSQL
            ' The index is built while ReportObjects is empty, so creating it cannot fail on rows
            ' that already break it.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE TextObjects " & vbCrLf & _
                     " ADD CONSTRAINT FK_TextObjects_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' This key depends on IDX_ReportObjects, created in the statement just before it.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createTextObjectTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' ObjectPosition stores each object's position and size as floating-point values.
    ''' </summary>
    Private Function createObjectPositionTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create ObjectPosition Table")

        Try

            ' Brackets let names that clash with SQL keywords, such as Top and Left, be used as
            ' column names.
            rmSQL = "CREATE TABLE  ObjectPosition ( " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " ReportObject_Id int NOT NULL, " & vbCrLf & _
                                        " [Top] float NOT NULL, " & vbCrLf & _
                                        " [Left] float NOT NULL, " & vbCrLf & _
                                        " [Height] float NOT NULL, " & vbCrLf & _
                                        " [Width] float NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' The columns are named Top, Left, Height and Width; queries have to bracket Top and
            ' Left in the same way.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE ObjectPosition " & vbCrLf & _
                     " ADD CONSTRAINT FK_ObjectPosition_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes its position row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createObjectPositionTable.")
            Return (1)
        End Try

    End Function


    ''' <summary>
    ''' LineObjects stores line styling and the section where a line ends.
    ''' </summary>
    Private Function createLineObjectTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create LineObject Table")

        Try

            rmSQL = "CREATE TABLE  LineObjects ( " & vbCrLf & _
                               " Report_Id int NOT NULL, " & vbCrLf & _
                                " ReportObject_Id int NOT NULL, " & vbCrLf & _
                                " Name varchar(255) NOT NULL, " & vbCrLf & _
                                " CssClass varchar(255) NOT NULL, " & vbCrLf & _
                                " EndSection_ID int NOT NULL, " & vbCrLf & _
                                " ExtendToBottomOfSection bit NOT NULL, " & vbCrLf & _
                                " Kind varchar(255) NOT NULL, " & vbCrLf & _
                                " LineColor varchar(255) NOT NULL, " & vbCrLf & _
                                " LineStyle varchar(255) NOT NULL, " & vbCrLf & _
                                " LineThickness int NOT NULL, " & vbCrLf & _
                                " Suppress bit NOT NULL, " & vbCrLf & _
                                " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                                " ) "

            rmCmd.CommandText = rmSQL
            ' LineThickness is an int, while the colour and style values are text.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE LineObjects " & vbCrLf & _
                     " ADD CONSTRAINT FK_LineObject_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes its line row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createLineObjectTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' BorderFormatting stores border styles and colours per object.
    ''' </summary>
    Private Function createBorderFormattingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create BorderFormatting Table")

        Try

            rmSQL = "CREATE TABLE  BorderFormatting ( " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " ReportObject_Id int NOT NULL, " & vbCrLf & _
                                        " BackgroundColor varchar(255) NOT NULL, " & vbCrLf & _
                                        " BorderColor varchar(255) NOT NULL, " & vbCrLf & _
                                        " BottomStyle varchar(255) NOT NULL, " & vbCrLf & _
                                        " DropShadow bit NOT NULL, " & vbCrLf & _
                                        " LeftStyle varchar(255) NOT NULL, " & vbCrLf & _
                                        " RightStyle varchar(255) NOT NULL, " & vbCrLf & _
                                        " TightHorizontal bit NOT NULL, " & vbCrLf & _
                                        " TopStyle varchar(255) NOT NULL, " & vbCrLf & _
                                        " UseBGColor bit NOT NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' Each side's style is a separate text column.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE BorderFormatting " & vbCrLf & _
                     " ADD CONSTRAINT FK_BorderFormatting_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)  ON DELETE CASCADE  "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes its border row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createBorderFormattingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' CommonFormatting holds formatting shared by every kind of object.
    ''' </summary>
    Private Function createCommonFormattingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create CommonFormatting Table")

        Try

            ' HypertextText and HypertextType are dropped and replaced by HyperlinkText and
            ' HyperlinkType in the 5.05 step. HorizontalAlignment becomes varchar there.
            rmSQL = "CREATE TABLE  CommonFormatting ( " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " ReportObject_Id int NOT NULL, " & vbCrLf & _
                                        " CanGrow bit NOT NULL, " & vbCrLf & _
                                        " CloseBorderonPageBreak bit NOT NULL, " & vbCrLf & _
                                        " CssClass varchar(255) NOT NULL, " & vbCrLf & _
                                        " HorizontalAlignment int NOT NULL, " & vbCrLf & _
                                        " KeepTogether bit NOT NULL, " & vbCrLf & _
                                        " HypertextText varchar(255) NOT NULL, " & vbCrLf & _
                                        " HypertextType varchar(255) NOT NULL, " & vbCrLf & _
                                        " [Suppress] bit NOT NULL, " & vbCrLf & _
                                        " TextRotationAngle int NOT NULL, " & vbCrLf & _
                                        " ToolTip text NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' ToolTip is text and nullable; every other non-key column is NOT NULL.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE CommonFormatting " & vbCrLf & _
                     " ADD CONSTRAINT FK_CommonFormatting_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes its common formatting row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createCommonFormattingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' ParagraphFormatting stores indents and line spacing per object.
    ''' </summary>
    Private Function createParagraphFormattingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create ParagraphFormatting Table")

        Try

            rmSQL = "CREATE TABLE  ParagraphFormatting ( " & vbCrLf & _
                                        " Report_Id int NOT NULL, " & vbCrLf & _
                                        " ReportObject_Id int NOT NULL, " & vbCrLf & _
                                        " FirstLineIndent int NOT NULL, " & vbCrLf & _
                                        " LeftIndent int NOT NULL, " & vbCrLf & _
                                        " LineSpacing float NOT NULL, " & vbCrLf & _
                                        " LineSpacingType varchar(255) NOT NULL, " & vbCrLf & _
                                        " RightIndent int NOT NULL, " & vbCrLf & _
                                        " TextFormat int NOT NULL, " & vbCrLf & _
                                        " Paragraph_Id int NULL, " & vbCrLf & _
                                        " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                                        " ) "

            rmCmd.CommandText = rmSQL
            ' Paragraph_Id is nullable and not tied to another table.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE ParagraphFormatting " & vbCrLf & _
                     " ADD CONSTRAINT FK_ParagraphFormatting_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes its paragraph row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createParagraphFormattingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' Font holds one font definition per Font_Id and report in this layout.
    ''' </summary>
    Private Function createFontTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create Font Table")

        Try

            ' The 5.1.1 step drops this table and recreates it with Reportobject_Id in the key.
            rmSQL = "CREATE TABLE  Font ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " Font_Id int NOT NULL, " & vbCrLf & _
                            " Bold bit NOT NULL, " & vbCrLf & _
                            " Charset int NOT NULL, " & vbCrLf & _
                            " Italic bit NOT NULL, " & vbCrLf & _
                            " FontName varchar(255) NOT NULL, " & vbCrLf & _
                            " FontSize float NOT NULL, " & vbCrLf & _
                            " Strikethrough bit NOT NULL, " & vbCrLf & _
                            " Underline bit NOT NULL, " & vbCrLf & _
                            " Weight int NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, Font_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' FontSize is a float, so fractional sizes such as 8.5 are kept.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE Font " & vbCrLf & _
                     " ADD CONSTRAINT FK_Font_Reports   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id) REFERENCES Reports ( Report_Id)  ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' This Reports key exists only in the 5.0 layout; the 5.1.1 rebuild creates the table
            ' without it.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createFontTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' FontFormatting stores spacing, colour and font id per object.
    ''' </summary>
    Private Function createFontFormattingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create FontFormatting Table")

        Try


            rmSQL = "CREATE TABLE  FontFormatting ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " Font_Id int NOT NULL, " & vbCrLf & _
                            " CharacterSpacing int NOT NULL, " & vbCrLf & _
                            " Color varchar(255) NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' Color is stored as text.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE FontFormatting " & vbCrLf & _
                     " ADD CONSTRAINT FK_FontFormatting_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id,ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id,ReportObject_Id)  ON DELETE CASCADE  "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes its font formatting row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createFontFormattingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' HyperlinkFormatting stores the hyperlink type and text per object.
    ''' </summary>
    Private Function createHyperlinkFormattingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create HyperlinkFormatting Table")

        Try

            rmSQL = "CREATE TABLE  HyperlinkFormatting ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " HyperlinkType varchar(255) NOT NULL, " & vbCrLf & _
                            " HyperlinkText varchar(255) NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' Both columns are NOT NULL, so objects without a link need empty strings.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE HyperlinkFormatting " & vbCrLf & _
                     " ADD CONSTRAINT FK_HyperlinkFormatting_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id,ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id,ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes its hyperlink row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createHyperlinkFormattingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' FieldElementsMapping records which field elements an object contains, in order.
    ''' </summary>
    Private Function createFieldElementsMappingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create FieldElementsMapping Table")

        Try

            ' FieldElementSeq is part of the key, so the same element can appear several times in
            ' one object at different positions.
            rmSQL = "CREATE TABLE  FieldElementsMapping ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " FieldElement_Id int NOT NULL, " & vbCrLf & _
                            " FieldElementSeq int NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id,FieldElement_Id,FieldElementSeq)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' FieldElementSeq gives the position; it has no check that keeps the numbers in
            ' sequence.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE FieldElementsMapping " & vbCrLf & _
                     " ADD CONSTRAINT FK_FieldElementsMapping_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id,ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id,ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes all of its mapping rows at once.
            rmCmd.Execute()


            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createFieldElementsMappingTable.")
            Return (1)
        End Try

    End Function


    ''' <summary>
    ''' BoxObjects stores box geometry and styling per object.
    ''' </summary>
    Private Function createBoxObjectTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create BoxObject Table")

        Try

            rmSQL = "CREATE TABLE  BoxObjects ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " CloseAtPageBreak bit NOT NULL, " & vbCrLf & _
                            " CornerEllipseHeight int NOT NULL, " & vbCrLf & _
                            " CornerEllipseWidth int NOT NULL, " & vbCrLf & _
                            " CssClass varchar(255) NOT NULL, " & vbCrLf & _
                            " ExtendToBottomOfSection bit NOT NULL, " & vbCrLf & _
                            " FillColor varchar(255) NOT NULL, " & vbCrLf & _
                            " HasDropShadow bit NOT NULL, " & vbCrLf & _
                            " LineColor varchar(255) NOT NULL, " & vbCrLf & _
                            " LineStyle varchar(255) NOT NULL, " & vbCrLf & _
                            " LineThickness int NOT NULL, " & vbCrLf & _
                            " Name varchar(255) NOT NULL, " & vbCrLf & _
                            " Kind varchar(255) NOT NULL, " & vbCrLf & _
                            " Suppress bit NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' The corner ellipse size is stored as two ints.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE BoxObjects " & vbCrLf & _
                     " ADD CONSTRAINT FK_BoxObject_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes its box row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createBoxObjectTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' BlobObjects stores cropping and scaling for objects bound to a database field.
    ''' </summary>
    Private Function createBlobObjectTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create BlobObjects Table")

        Try


            rmSQL = "CREATE TABLE  BlobObjects ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " Name varchar(255) NOT NULL, " & vbCrLf & _
                            " BottomCropping int NOT NULL, " & vbCrLf & _
                            " LeftCropping int NOT NULL, " & vbCrLf & _
                            " TopCropping int NOT NULL, " & vbCrLf & _
                            " RightCropping int NOT NULL, " & vbCrLf & _
                            " XScaling int NOT NULL, " & vbCrLf & _
                            " YScaling int NOT NULL, " & vbCrLf & _
                            " Kind varchar(255) NOT NULL, " & vbCrLf & _
                            " DatabaseField_Id int NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' DatabaseField_Id is NOT NULL, so every blob row must name a field.
            rmCmd.Execute()

            ' Every blob row must name an existing database field of the same report, and deleting
            ' that field deletes the blob row.
            rmSQL = "ALTER TABLE BlobObjects " & vbCrLf & _
                     " ADD CONSTRAINT FK_BlobObjects_DatabaseFields   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id,DatabaseField_Id) " & _
                     "REFERENCES DatabaseFields ( Report_Id,Field_Id) ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' The key references DatabaseFields as (Report_Id, Field_Id), the column order of that
            ' table's primary key.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE BlobObjects " & vbCrLf & _
                     " ADD CONSTRAINT FK_BlobObjects_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Both keys cascade, so the row is removed with either its field or its object.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createBlobObjectTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' BooleanFormatting stores how boolean values are output.
    ''' </summary>
    Private Function createBooleanFormattingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create BooleanFormatting Table")

        Try


            rmSQL = "CREATE TABLE  BooleanFormatting ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " BooleanOutputType varchar(255) NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' There is one output type per object.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE BooleanFormatting " & vbCrLf & _
                     " ADD CONSTRAINT FK_BooleanFormatting_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createBooleanFormattingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' CurrencyFormatting stores currency symbol settings per object.
    ''' </summary>
    Private Function createCurrencyFormattingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create CurrencyFormatting Table")

        Try

            rmSQL = "CREATE TABLE  CurrencyFormatting ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " PositionType varchar(255) NOT NULL, " & vbCrLf & _
                            " Symbol varchar(255) NOT NULL, " & vbCrLf & _
                            " SymbolType varchar(255) NOT NULL, " & vbCrLf & _
                            " UseOneSymbolPerPage bit NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' Symbol is free text, so multi-character symbols fit.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE CurrencyFormatting " & vbCrLf & _
                     " ADD CONSTRAINT FK_CurrencyFormatting_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createCurrencyFormattingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' DateFormatting stores every date display setting as text.
    ''' </summary>
    Private Function createDateFormattingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create DateFormatting Table")

        Try


            rmSQL = "CREATE TABLE  DateFormatting ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " CalendarType varchar(255) NOT NULL, " & vbCrLf & _
                            " DayType varchar(255) NOT NULL, " & vbCrLf & _
                            " EraType varchar(255) NOT NULL, " & vbCrLf & _
                            " FirstSeparator varchar(255) NOT NULL, " & vbCrLf & _
                            " LeadingDayPosition varchar(255) NOT NULL, " & vbCrLf & _
                            " LeadingDaySeparator varchar(255) NOT NULL, " & vbCrLf & _
                            " LeadingDayType varchar(255) NOT NULL, " & vbCrLf & _
                            " MonthType varchar(255) NOT NULL, " & vbCrLf & _
                            " DateOrder varchar(255) NOT NULL, " & vbCrLf & _
                            " PrefixSeparator varchar(255) NOT NULL, " & vbCrLf & _
                            " SecondSeparator varchar(255) NOT NULL, " & vbCrLf & _
                            " SuffixSeparator varchar(255) NOT NULL, " & vbCrLf & _
                            " YearType varchar(255) NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' DateOrder and each separator are separate columns, all NOT NULL.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE DateFormatting " & vbCrLf & _
                     " ADD CONSTRAINT FK_DateFormatting_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createDateFormattingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' DateTimeFormatting keeps a single default-type setting per object.
    ''' </summary>
    Private Function createDateTimeFormattingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create DateTimeFormatting Table")

        Try


            rmSQL = "CREATE TABLE  DateTimeFormatting ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " DateWindowsDefaultType varchar(255) NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' There is one row per object.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE DateTimeFormatting " & vbCrLf & _
                     " ADD CONSTRAINT FK_DateTimeFormatting_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createDateTimeFormattingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' NumberFormatting stores decimal, rounding and sign settings.
    ''' </summary>
    Private Function createNumberFormattingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create NumberFormatting Table")

        Try


            rmSQL = "CREATE TABLE  NumberFormatting ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " DecimalPlaces int NOT NULL, " & vbCrLf & _
                            " DecimalSymbol varchar(255) NOT NULL, " & vbCrLf & _
                            " DisplayReverseSign varchar(255) NOT NULL, " & vbCrLf & _
                            " NegativeType varchar(255) NOT NULL, " & vbCrLf & _
                            " RoundingType varchar(255) NOT NULL, " & vbCrLf & _
                            " ThousandsSeparators bit NOT NULL, " & vbCrLf & _
                            " ThousandSymbol varchar(255) NOT NULL, " & vbCrLf & _
                            " ZeroValueString varchar(255) NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' DecimalPlaces is an int; the symbols and types are text.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE NumberFormatting " & vbCrLf & _
                     " ADD CONSTRAINT FK_NumberFormatting_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createNumberFormattingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' TimeFormatting stores hour, minute and AM/PM display settings.
    ''' </summary>
    Private Function createTimeFormattingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create TimeFormatting Table")

        Try


            rmSQL = "CREATE TABLE  TimeFormatting ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " AmPmPosition varchar(255) NOT NULL, " & vbCrLf & _
                            " AmString varchar(255) NOT NULL, " & vbCrLf & _
                            " HourMinuteSeparator varchar(255) NOT NULL, " & vbCrLf & _
                            " HourType varchar(255) NOT NULL, " & vbCrLf & _
                            " MinuteSecondSeparator varchar(255) NOT NULL, " & vbCrLf & _
                            " MinuteType varchar(255) NOT NULL, " & vbCrLf & _
                            " PmString varchar(255) NOT NULL, " & vbCrLf & _
                            " SecondType varchar(255) NOT NULL, " & vbCrLf & _
                            " TimeBase varchar(255) NOT NULL, " & vbCrLf & _
                            " UseLeadingZero bit NOT NULL, " & vbCrLf & _
                            " UseSystemDefaults bit NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' UseSystemDefaults and UseLeadingZero are bits; the rest are text.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE TimeFormatting " & vbCrLf & _
                     " ADD CONSTRAINT FK_TimeFormatting_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createTimeFormattingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' CrossTabObjects stores the display flags of each cross-tab.
    ''' </summary>
    Private Function createCrossTabObjectTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create CrossTabObjects Table")

        Try


            rmSQL = "CREATE TABLE  CrossTabObjects ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " Name varchar(255) NOT NULL, " & vbCrLf & _
                            " ColumnGrandTotalColor varchar(255) NOT NULL, " & vbCrLf & _
                            " EnableKeepColumnsTogether bit NOT NULL, " & vbCrLf & _
                            " EnableRepeatRowLabels bit NOT NULL, " & vbCrLf & _
                            " EnableShowCellMargins bit NOT NULL, " & vbCrLf & _
                            " EnableShowGrid bit NOT NULL, " & vbCrLf & _
                            " EnableSuppressColumnGrandTotals bit NOT NULL, " & vbCrLf & _
                            " enableSuppressEmptyCols bit NOT NULL, " & vbCrLf & _
                            " EnableSuppressEmptyRows bit NOT NULL, " & vbCrLf & _
                            " EnableSuppressRowGrandTotals bit NOT NULL, " & vbCrLf & _
                            " Kind varchar(255) NOT NULL, " & vbCrLf & _
                            " RowGrandTotalColor varchar(255) NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' Grand total colours are stored as text.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE CrossTabObjects " & vbCrLf & _
                     " ADD CONSTRAINT FK_CrossTabObject_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createCrossTabObjectTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' CrossTabGroups stores a group's field, sort and suppression settings.
    ''' </summary>
    Private Function createCrossTabGroupTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create CrossTabGroups Table")

        Try


            ' With this key, each object can hold only one group row; a second group for the same
            ' object is rejected as a duplicate.
            rmSQL = "CREATE TABLE  CrossTabGroups ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " Type varchar(255) NOT NULL, " & vbCrLf & _
                            " Group_Id int NOT NULL, " & vbCrLf & _
                            " Field_Id int NOT NULL, " & vbCrLf & _
                            " BackgroundColor varchar(255) NOT NULL, " & vbCrLf & _
                            " Condition varchar(255) NOT NULL, " & vbCrLf & _
                            " EnableSuppressLabel bit NOT NULL, " & vbCrLf & _
                            " EnableSuppressSubtotal bit NOT NULL, " & vbCrLf & _
                            " Kind varchar(255) NOT NULL, " & vbCrLf & _
                            " SortDirection varchar(255) NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' Group_Id and Field_Id are part of the row but not of the key.
            rmCmd.Execute()

            ' The key references ReportObjects, not CrossTabObjects, whatever the constraint name
            ' says.
            rmSQL = "ALTER TABLE CrossTabGroups " & vbCrLf & _
                     " ADD CONSTRAINT FK_CrossTabGroup_CrossTabObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes its group row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createCrossTabGroupTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' OleObjects records the OLE source of each object.
    ''' </summary>
    Private Function createOleObjectsTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create OleObjects Table")

        Try


            rmSQL = "CREATE TABLE  OleObjects ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " Name varchar(255) NOT NULL, " & vbCrLf & _
                            " OleSource varchar(255) NOT NULL, " & vbCrLf & _
                            " Kind varchar(255) NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' OleSource is varchar(255), so longer source strings do not fit.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE OleObjects " & vbCrLf & _
                     " ADD CONSTRAINT FK_OleObject_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createOleObjectsTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' PictureFormatting stores cropping and scaling of pictures.
    ''' </summary>
    Private Function createPictureFormattingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create PictureFormatting Table")

        Try


            rmSQL = "CREATE TABLE  PictureFormatting ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " BottomCropping int NOT NULL, " & vbCrLf & _
                            " TopCropping int NOT NULL, " & vbCrLf & _
                            " LeftCropping int NOT NULL, " & vbCrLf & _
                            " RightCropping int NOT NULL, " & vbCrLf & _
                            " ScaledHeight int NOT NULL, " & vbCrLf & _
                            " ScaledWidth int NOT NULL, " & vbCrLf & _
                            " XScaling int NOT NULL, " & vbCrLf & _
                            " YScaling int NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' The cropping and scaling values are ints, the same layout as in BlobObjects.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE PictureFormatting " & vbCrLf & _
                     " ADD CONSTRAINT FK_PictureFormatting_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createPictureFormattingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' OlapGridObjects stores only a name and kind per object.
    ''' </summary>
    Private Function createOlapGridObjectTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create OlapGridObjects Table")

        Try


            rmSQL = "CREATE TABLE  OlapGridObjects ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " Name varchar(255) NOT NULL, " & vbCrLf & _
                            " Kind varchar(255) NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' There is one row per object.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE OlapGridObjects " & vbCrLf & _
                     " ADD CONSTRAINT FK_OlapGridObjects_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createOlapGridObjectTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' GraphObjects stores chart settings, titles and font references per object.
    ''' </summary>
    Private Function createGraphObjectTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create GraphObjects Table")

        Try


            rmSQL = "CREATE TABLE  GraphObjects ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " Name varchar(255) NOT NULL, " & vbCrLf & _
                            " AutoRangeData2Axis bit NOT NULL, " & vbCrLf & _
                            " AutoRangeDataAxis bit NOT NULL, " & vbCrLf & _
                            " AutoRangeSeriesAxis bit NOT NULL, " & vbCrLf & _
                            " BarSize varchar(255) NOT NULL, " & vbCrLf & _
                            " CrossTabObject_Id int NOT NULL, " & vbCrLf & _
                            " Data2AxisDivisionMethod varchar(255) NOT NULL, " & vbCrLf & _
                            " Data2AxisDivisionNumber int NOT NULL, " & vbCrLf & _
                            " Data2AxisGridline varchar(255) NOT NULL, " & vbCrLf & _
                            " Data2AxisNumberFormat varchar(255) NOT NULL, " & vbCrLf & _
                            " Data2LabelFont_Id int NOT NULL, " & vbCrLf & _
                            " Data2Title ntext NULL, " & vbCrLf & _
                            " Data2TitleFont_Id int NOT NULL, " & vbCrLf & _
                            " DataAxisDivisionMethod varchar(255) NOT NULL, " & vbCrLf & _
                            " DataAxisDivisionNumber int NOT NULL, " & vbCrLf & _
                            " DataAxisGridline varchar(255) NOT NULL, " & vbCrLf & _
                            " DataAxisNumberFormat varchar(255) NOT NULL, " & vbCrLf & _
                            " DataLabelFont_Id int NOT NULL, " & vbCrLf & _
                            " DataPoint varchar(255) NOT NULL, " & vbCrLf & _
                            " DataTitle ntext NULL, " & vbCrLf & _
                            " DataTitleFont_Id int NOT NULL, " & vbCrLf & _
                            " DataType varchar(255) NOT NULL, " & vbCrLf & _
                            " DataValueNumberFormat varchar(255) NOT NULL, " & vbCrLf & _
                            " EnableAutoScaleData2Axis bit NOT NULL, " & vbCrLf & _
                            " EnableAutoScaleDataAxis bit NOT NULL, " & vbCrLf & _
                            " EnableAutoScaleSeriesAxis bit NOT NULL, " & vbCrLf & _
                            " EnableForEachRecord bit NOT NULL, " & vbCrLf & _
                            " EnableShowLegend bit NOT NULL, " & vbCrLf & _
                            " EnableSummarizeValues bit NOT NULL, " & vbCrLf & _
                            " FootNote ntext NULL, " & vbCrLf & _
                            " FootnoteFont_Id int NOT NULL, " & vbCrLf & _
                            " GraphColor varchar(255) NOT NULL, " & vbCrLf & _
                            " GraphDirection varchar(255) NOT NULL, " & vbCrLf & _
                            " GraphType varchar(255) NOT NULL, " & vbCrLf & _
                            " GroupAxisGridline varchar(255) NOT NULL, " & vbCrLf & _
                            " GroupLabelFont_Id int NOT NULL, " & vbCrLf & _
                            " GroupsTitle ntext NULL, " & vbCrLf & _
                            " GroupTitleFont_Id int NOT NULL, " & vbCrLf & _
                            " IsData2TitleByDefault bit NOT NULL, " & vbCrLf & _
                            " IsDataTitleByDefault bit NOT NULL, " & vbCrLf & _
                            " IsFootnoteByDefault bit NOT NULL, " & vbCrLf & _
                            " IsGroupsTitleByDefault bit NOT NULL, " & vbCrLf & _
                            " IsSeriesTitleByDefault bit NOT NULL, " & vbCrLf & _
                            " IsSubTitleByDefault bit NOT NULL, " & vbCrLf & _
                            " IsTitleByDefault bit NOT NULL, " & vbCrLf & _
                            " IsXAxisTitleByDefault bit NOT NULL, " & vbCrLf & _
                            " IsYAxisTitleByDefault bit NOT NULL, " & vbCrLf & _
                            " IsZAxisTitleByDefault bit NOT NULL, " & vbCrLf & _
                            " Kind varchar(255) NOT NULL, " & vbCrLf & _
                            " LegendFont_Id int NOT NULL, " & vbCrLf & _
                            " LegendLayout varchar(255) NOT NULL, " & vbCrLf & _
                            " LegendPosition varchar(255) NOT NULL, " & vbCrLf & _
                            " MarkerShape varchar(255) NOT NULL, " & vbCrLf & _
                            " MarkerSize varchar(255) NOT NULL, " & vbCrLf & _
                            " MaxData2AxisValue int NOT NULL, " & vbCrLf & _
                            " MaxDataAxisValue int NOT NULL, " & vbCrLf & _
                            " MaxSeriesAxisValue int NOT NULL, " & vbCrLf & _
                            " MinData2AxisValue int NOT NULL, " & vbCrLf & _
                            " MinDataAxisValue int NOT NULL, " & vbCrLf & _
                            " MinsSeriesAxisValue int NOT NULL, " & vbCrLf & _
                            " PieSize varchar(255) NOT NULL, " & vbCrLf & _
                            " SeriesAxisDivisionMethod varchar(255) NOT NULL, " & vbCrLf & _
                            " SeriesAxisDivisionNumber int NOT NULL, " & vbCrLf & _
                            " SeriesAxisGridline varchar(255) NOT NULL, " & vbCrLf & _
                            " SeriesAxisNumberFormat varchar(255) NOT NULL, " & vbCrLf & _
                            " SeriesLabelFont_Id int NOT NULL, " & vbCrLf & _
                            " SeriesTitle ntext NULL, " & vbCrLf & _
                            " SeriesTitleFont_Id int NOT NULL, " & vbCrLf & _
                            " SliceDetachment varchar(255) NOT NULL, " & vbCrLf & _
                            " SubTitle ntext NULL, " & vbCrLf & _
                            " SubTitleFont_Id int NOT NULL, " & vbCrLf & _
                            " Title ntext NULL, " & vbCrLf & _
                            " TitleFont_Id int NOT NULL, " & vbCrLf & _
                            " ViewingAngle varchar(255) NOT NULL, " & vbCrLf & _
                            " XAxisTitle ntext NULL, " & vbCrLf & _
                            " Y2AxisTitle ntext NULL, " & vbCrLf & _
                            " YAxisTitle ntext NULL, " & vbCrLf & _
                            " ZAxisTitle ntext NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' The titles are ntext and nullable; the font ids are NOT NULL ints with no key to
            ' Font.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE GraphObjects " & vbCrLf & _
                     " ADD CONSTRAINT FK_GraphObjects_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes its chart row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createGraphObjectTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' ObjectFieldMapping ties one field id to each object.
    ''' </summary>
    Private Function createObjectFieldMappingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create ObjectFieldMapping Table")

        Try


            rmSQL = "CREATE TABLE  ObjectFieldMapping ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " Field_Id int NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' The key allows one mapping per object.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE ObjectFieldMapping " & vbCrLf & _
                     " ADD CONSTRAINT FK_ObjectFieldMapping_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createObjectFieldMappingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' MapObjects stores a name and kind per map object.
    ''' </summary>
    Private Function createMapObjectTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create MapObjects Table")

        Try


            rmSQL = "CREATE TABLE  MapObjects ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " Name varchar(255) NOT NULL, " & vbCrLf & _
                            " Kind varchar(255) NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' There is one row per object.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE MapObjects " & vbCrLf & _
                     " ADD CONSTRAINT FK_MapObject_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createMapObjectTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' SubreportObjects records which report a subreport object refers to.
    ''' </summary>
    Private Function createSubreportObjectTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create SubreportObjects Table")

        Try


            rmSQL = "CREATE TABLE  SubreportObjects ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " Name varchar(255) NOT NULL, " & vbCrLf & _
                            " Kind varchar(255) NOT NULL, " & vbCrLf & _
                            " SubReport_Report_Id int NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' SubReport_Report_Id is NOT NULL but not tied to Reports by a key.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE SubreportObjects " & vbCrLf & _
                     " ADD CONSTRAINT FK_SubreportObjects_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes its subreport row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createSubreportObjectTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' SubreportLinks pairs a main-report field with a subreport field.
    ''' </summary>
    Private Function createSubreportLinksTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create SubreportLinks Table")

        Try


            rmSQL = "CREATE TABLE  SubreportLinks ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " MainReportField_Id int NOT NULL, " & vbCrLf & _
                            " SubReport_Report_Id int NOT NULL, " & vbCrLf & _
                            " SubReportField_Id int NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id,MainReportField_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' The key includes MainReportField_Id, so one object can hold several links, one per
            ' main-report field.
            rmCmd.Execute()


            ' This key ties the subreport side of a link to the subreport's own field. No key
            ' checks the main-report side.
            rmSQL = "ALTER TABLE SubreportLinks " & vbCrLf & _
                     " ADD CONSTRAINT FK_SubreportLinks_Fields2   " & vbCrLf & _
                     " FOREIGN KEY (SubReportField_Id,  SubReport_Report_Id)" & _
                     " REFERENCES Fields ( Field_Id,  Report_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the subreport's field removes its link rows.
            rmCmd.Execute()


            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createSubreportLinksTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' SubreportFormatting stores the on-demand setting and name of each subreport.
    ''' </summary>
    Private Function createSubreportFormattingTable() As Integer

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create SubreportFormatting Table")

        Try


            rmSQL = "CREATE TABLE  SubreportFormatting ( " & vbCrLf & _
                            " Report_Id int NOT NULL, " & vbCrLf & _
                            " ReportObject_Id int NOT NULL, " & vbCrLf & _
                            " SubreportName ntext NOT NULL, " & vbCrLf & _
                            " EnableOnDemand bit NOT NULL, " & vbCrLf & _
                            " SubReport_Report_Id int NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(Report_Id, ReportObject_Id)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' SubreportName is ntext and NOT NULL.
            rmCmd.Execute()

            rmSQL = "ALTER TABLE SubreportFormatting " & vbCrLf & _
                     " ADD CONSTRAINT FK_SubreportFormatting_ReportObjects   " & vbCrLf & _
                     " FOREIGN KEY ( Report_Id, ReportObject_Id) " & _
                     "REFERENCES ReportObjects ( Report_Id, ReportObject_Id)   ON DELETE CASCADE "

            rmCmd.CommandText = rmSQL
            ' Deleting the report object removes this row.
            rmCmd.Execute()

            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createSubreportFormattingTable.")
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' RMDBControl is the key-value table that holds the schema version.
    ''' </summary>
    Private Function createRMDBControl() As Integer

        'This table stores control values for the Reporter database.

        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create RMDBControl Table")

        ' Creating this table is the last step of the build, so a failure here still leaves every
        ' other table in place.
        Try


            ' ControlKey is the primary key, so each control setting has exactly one row.
            rmSQL = "CREATE TABLE  RMDBControl ( " & vbCrLf & _
                            " ControlKey varchar(255) NOT NULL, " & vbCrLf & _
                            " ControlValue varchar(255) NOT NULL, " & vbCrLf & _
                            " PRIMARY KEY(ControlKey)  " & vbCrLf & _
                            " ) "

            rmCmd.CommandText = rmSQL
            ' No rows are inserted here; CreateRptDatabase adds the 'version' row through
            ' UpdateRMDBControl.
            rmCmd.Execute()

            ' Success here lets the "I" insert in CreateRptDatabase find the table.
            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createRMDBControl.")
            ' A failure leaves the build without a control table, so the insert that follows fails
            ' as well.
            Return (1)
        End Try

    End Function

    ''' <summary>
    ''' This function builds three views inside a single Try, so the first view that fails ends it
    ''' with 1 and the remaining views are not attempted.
    ''' </summary>
    Private Function createCommonViews() As Integer
        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create Common Views")

        Try

            ' The five SELECTs are combined with UNION into one view. Each branch finds a report's
            ' database fields by a different route: field names, field ids, record selection,
            ' group selection and formula text.
            rmSQL = "Create view AllDatabaseFieldsUsedInReport as " & vbCrLf & _
"select reports.reportname, databasefields.databasefielddisplayname, databasefields.databasefieldname, databasefields.numberofbytes, databasefields.valuetype, databasefields.tablealiasname " & _
"from (fields inner join databasefields on fields.report_id = databasefields.report_id) inner join reports on databasefields.report_id = reports.report_id " & _
"where (((fields.report_id)= enter report id ) and ((fields.kind) in (5,3)) and ((instr( fields . name , databasefields . name ))<>0)); " & _
"union " & vbCrLf & _
"select reports.reportname, databasefields.databasefielddisplayname, databasefields.databasefieldname, databasefields.numberofbytes, databasefields.valuetype, databasefields.tablealiasname " & _
"from fields inner join (reports inner join databasefields on reports.report_id = databasefields.report_id) on (reports.report_id = fields.report_id) and (fields.report_id = databasefields.report_id) and " & _
"(fields.field_id = databasefields.field_id) where (((databasefields.report_id)= enter report id )); " & _
"union " & vbCrLf & _
"select reports.reportname, databasefields.databasefielddisplayname, databasefields.databasefieldname, databasefields.numberofbytes, databasefields.valuetype, databasefields.tablealiasname " & _
"from databasefields inner join reports on databasefields.report_id = reports.report_id " & _
"where (((reports.report_id)= enter report id ) " & _
" and ((instr( reports . recordselectionformula , databasefields . name ))<>0)); " & _
"union " & vbCrLf & _
"select reports.reportname, databasefields.databasefielddisplayname, databasefields.databasefieldname, databasefields.numberofbytes, databasefields.valuetype, databasefields.tablealiasname " & _
"from databasefields inner join reports on databasefields.report_id = reports.report_id " & _
"where (((reports.report_id)= enter report id ) " & _
" and ((instr( reports . groupselectionformula , databasefields . name ))<>0)); " & _
"union " & vbCrLf & _
"select reports.reportname, databasefields.databasefielddisplayname, databasefields.databasefieldname, databasefields.numberofbytes, databasefields.valuetype, databasefields.tablealiasname " & _
"from (databasefields inner join reports on databasefields.report_id = reports.report_id) inner join formulafields on reports.report_id = formulafields.report_id " & _
"where (((reports.report_id)= enter report id ) and ((instr( formulafields . formulatext , databasefields . name ))<>0));"

            rmCmd.CommandText = rmSQL
            ' A failure on this first view skips the other two, because all three share one Try.
            rmCmd.Execute()

            ' Access treats a bracketed name that matches no column as a parameter, so this view
            ' asks for the field name each time it is queried.
            rmSQL = "Create view ReportsWhereFieldIsUsed as " & vbCrLf & _
"SELECT Fields.Name, Reports.ReportFileName " & _
"FROM Reports INNER JOIN Fields ON Reports.Report_Id = Fields.Report_Id " & _
"WHERE (((Fields.Name)=[Enter the Field Name]));"

            rmCmd.CommandText = rmSQL
            ' This view lists each report that contains a field with the supplied name.
            rmCmd.Execute()

            ' The join to Font uses Reportobject_Id, which exists only in the Font layout created
            ' by the 5.1.1 step.
            rmSQL = "Create view TextObjectsUsedInReport as " & vbCrLf & _
"SELECT Reports.ReportFileName, TextObjects.Name, ObjectPosition.ObjectTop, " & _
"ObjectPosition.ObjectLeft, ObjectPosition.Height, ObjectPosition.Width, " & _
"Font.FontName, Font.FontSize, FontFormatting.Color " & _
" FROM ((((Reports INNER JOIN ReportObjects ON Reports.Report_Id = ReportObjects.Report_Id)" & _
" INNER JOIN TextObjects ON (Reports.Report_Id = TextObjects.Report_Id)" & _
" AND (ReportObjects.ReportObject_Id = TextObjects.ReportObject_Id)" & _
" AND (ReportObjects.Report_Id = TextObjects.Report_Id)) INNER JOIN FontFormatting ON" & _
" (Reports.Report_Id = FontFormatting.Report_Id) AND (ReportObjects.ReportObject_Id = FontFormatting.ReportObject_Id)" & _
" AND (ReportObjects.Report_Id = FontFormatting.Report_Id)) INNER JOIN Font ON" & _
" (Font.Font_Id = FontFormatting.Font_Id) AND " & _
" (Font.Reportobject_Id = FontFormatting.Reportobject_Id) AND (Font.Report_Id = FontFormatting.Report_Id) AND " & _
"(Reports.Report_Id = Font.Report_Id)) INNER JOIN ObjectPosition ON (Reports.Report_Id = ObjectPosition.Report_Id) AND (ReportObjects.ReportObject_Id = ObjectPosition.ReportObject_Id)" & _
" AND (ReportObjects.Report_Id = ObjectPosition.Report_Id) " & _
" WHERE (((Reports.Report_Id)=[Enter Report Id]));"

            rmCmd.CommandText = rmSQL
            ' This view is also filtered by a bracketed prompt, here for the report id.
            rmCmd.Execute()

            ' Zero is returned only if all three views were created.
            Return (0)

        Catch
            MsgBox(ErrorToString, MsgBoxStyle.Critical, "createCommonViews.")
            ' The same 1 failure code as the create steps.
            Return (1)
        End Try

    End Function

    Private Function NO_createCommonViews() As Integer
        'All new views should be build in functions which return the SQL that defines the view
        'It is not necessary to adjust the schema version in these methods. The decision about whether to 
        'implement the changes caused by the new view should be made in the calling procedure, not in 
        'the create view function/method

        Return ""

    End Function

    Private Function createviewReportColumnCrossRef() As Object

        Return ""

    End Function

    Private Function createviewReportMetrics() As Object

        ' The log line uses the same text as createCommonViews.
        log.Debug(MethodBase.GetCurrentMethod.DeclaringType.ToString & " - create Common Views")

        Dim viewCmd As New ADODB.Command

        viewCmd = New ADODB.Command

        ' The Catch is empty, so a failed Create, for example when a view of that name already
        ' exists, is ignored.
        Try

            ' The statement creates AllDatabaseFieldsUsedInReport from the same metrics SELECT
            ' that the 5.1.1 step uses.
            rmSQL = "Create view AllDatabaseFieldsUsedInReport as " & vbCrLf & _
"SELECT r.Report_ID, r.ReportFileName, r.Title, r.RevisionNumber, r.Author, rs.Created, rs.TotalEditTime, rs.LastSavedBy, rs.LastSaved, " & _
"(select count(*) from ReportObjects ro  where  r.Report_ID =  ro.Report_ID) AS ObjectCount, " & _
"(select count(*) from SubReportObjects sro  where  r.Report_ID =  sro.Report_ID) AS SubReportCount, " & vbCrLf & _
" (select count(*) from Tables t  where  r.Report_ID =  t.Report_ID) AS TableCount, " & _
"(select count(*) from GroupNameFields gnf where  r.Report_ID =  gnf.Report_ID) AS GroupCount, " & _
"(select count(*) from sections s  where  r.Report_ID =  s.Report_ID) AS SectionCount, " & _
"(select count(*) from FormulaFields f  where  r.Report_ID =  f.Report_ID) AS FormulaCount " & vbCrLf & _
" FROM Reports AS r, Report_Statistics AS rs " & _
"WHERE r.Report_id=rs.Report_ID;"

            ' The statement runs on the shared rmCmd and its current connection, and it overwrites
            ' rmSQL and CommandText.
            rmCmd.CommandText = rmSQL
            ' No Return statement runs, so the function's Object result is Nothing.
            rmCmd.Execute()

        Catch


        End Try

    End Function


    Private Sub AddRptColumn()
    End Sub

    Private Sub UpdateFieldElementsMappingTable()
    End Sub

    Private Sub UpdateConditionalFormulaTable()
    End Sub

    ''' <summary>
    ''' Copies the database file once per schema check, before the first statement that changes the
    ''' schema. The file name uses today's date, with a counter added when that name is already
    ''' taken.
    ''' </summary>
    Private Sub SetBackup()
        ' This holds the candidate backup name, changed on each pass of the loop below until no
        ' file has that name.
        Dim sBackupName As String
        ' This counter is appended only when the plain dated name is already taken.
        Dim i As Integer

        ' Only the first call after bBackedup is cleared does any file work. Later calls in the
        ' same schema check return at once.
        If Not bBackedup Then
            ' The last four characters of dbPath are assumed to be the extension, so dbPath must
            ' be at least four characters long. For example, RptMiner5.mdb becomes
            ' RptMiner5_BackupYYYYMMDD.mdb.
            sBackupName = Left(dbPath, Len(dbPath) - 4) & "_" & "Backup" & Format(Now(), "yyyyMMdd") & ".mdb"
            ' Dir returns an empty string when no file matches, so a non-empty result means that
            ' today's plain backup name is already used.
            If Not Dir(sBackupName) = "" Then
                ' The counter starts at 0 and is incremented before first use, so the first
                ' suffixed name ends in _1.
                i = 0
                ' The counter restarts at 1 on every call and stops at the first unused name,
                ' giving _1, _2 and so on for further backups on the same day.
                While Not Dir(sBackupName) = ""
                    ' Each pass tries the next number. For example, if _1 and _2 exist, the loop
                    ' stops at _3.
                    i += 1
                    ' Now() is read again on each pass, so every candidate name is built from the
                    ' date at that moment.
                    sBackupName = Left(dbPath, Len(dbPath) - 4) & "_" & "Backup" & Format(Now(), "yyyyMMdd") & "_" & i & ".mdb"
                End While
            End If
            ' FileCopy throws if the copy fails. The flag below then stays False, so the next step
            ' that calls SetBackup tries again.
            FileCopy(dbPath, sBackupName)
            ' The log records the exact backup file name, so it can be found and restored by hand.
            log.Debug("The original Report Miner database has been backed up as:" & sBackupName)
            ' The flag is set only after FileCopy has returned, so a failed copy leaves it False.
            bBackedup = True
        End If

    End Sub

End Class
