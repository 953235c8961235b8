' Loads, defaults and saves the application's settings, which live in the shared RMConfig object.
' At startup GetRMConfig reads an XML file in the folder MainForm.strRMPath. When that file is
' absent, it pulls older values from the current user's registry and writes them out as XML. If no
' document path results, it fills in defaults and saves those instead. GetXMLSettings and
' SaveXMLSettings are the paired reader and writer of the file, and GetRMRegSettings and
' SaveRMRegSettings are the pair for the registry, which holds only the folder and extract
' options.
Option Compare Text
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Xml
Imports Microsoft.Win32
Imports System.Text

''' <summary>
''' All members are Shared and exchange values through RMConfig, so they are called without an
''' instance.
''' </summary>
Public Class Main
    Dim iResult As Integer

    Public Shared Sub GetRMConfig()

        ' The XML file wins whenever it exists. Its DocPath is not checked on this branch, so a
        ' file with an empty DocPath does not trigger the defaults.
        If IO.File.Exists(MainForm.strRMPath & "\RMConfig.XML") Then
            GetXMLSettings(MainForm.strRMPath & "\RMConfig.XML")
        Else
            ' If the registry key is missing, OpenSubKey returns Nothing and GetRMRegSettings
            ' throws on its first read. The empty Catch swallows that, and any failure writing the
            ' file, leaving whatever values were set before the failure.
            Try
                GetRMRegSettings()
                SaveXMLSettings(MainForm.strRMPath & "\RMConfig.XML")
            Catch ex As Exception
            End Try
            ' Reaching here with no DocPath means the registry gave nothing usable. The defaults
            ' then overwrite any file just written, and the message tells the user the paths still
            ' need setting.
            If RMConfig.DocPath = "" Then
                InitializeRMConfig()
                SaveXMLSettings(MainForm.strRMPath & "\RMConfig.XML")
                MsgBox("Report Miner Path Settings must be reviewed and set before mining reports. Use File > Settings to set the paths")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the file node by node and matches each element by name alone, whatever its parent, so
    ''' the Folders and Extract groups are only layout. For a matched element, the extra Read steps
    ''' onto its text node and Value gives that text. Elements not in the list, such as the group
    ''' elements, fall through untouched. Settings absent from the file keep the values they had
    ''' before the call.
    ''' </summary>
    Public Shared Sub GetXMLSettings(ByVal ConfigFileName As String)
        Dim r As XmlTextReader = New XmlTextReader(ConfigFileName)
        ' With no resolver, the reader fetches no external DTD or entity that the file may
        ' reference.
        r.XmlResolver = Nothing

        While r.Read
            Select Case r.NodeType
                Case XmlNodeType.Element
                    ' An empty setting is saved as an empty element (<ReportOwner />), which holds
                    ' no text to read, so its setting stays empty as it is at startup.
                    If r.IsEmptyElement Then Continue While
                    Select Case UCase(r.Name)
                        Case "RPTPATH"
                            r.Read()
                            RMConfig.RptPath = r.Value
                        Case "DOCPATH"
                            r.Read()
                            RMConfig.DocPath = r.Value
                        Case "RMDPATH"
                            r.Read()
                            RMConfig.RmdPath = r.Value
                        Case "DBPATH"
                            r.Read()
                            RMConfig.DBPath = r.Value
                        Case "CREATERMDFILE"
                            r.Read()
                            RMConfig.CreateRMDFile = r.Value
                        Case "CREATEWORDDOC"
                            r.Read()
                            RMConfig.CreateWordDoc = r.Value
                        Case "UPDATEDB"
                            r.Read()
                            RMConfig.UpdateDB = r.Value
                        Case "SHOWTOC"
                            r.Read()
                            RMConfig.ShowTOC = r.Value
                        Case "SHOWRPTSUMMARY"
                            r.Read()
                            RMConfig.ShowRptSummary = r.Value
                        Case "SHOWLAYOUT"
                            r.Read()
                            RMConfig.ShowLayout = r.Value
                        Case "SHOWHIDDENSECTIONS"
                            r.Read()
                            RMConfig.ShowHiddenSections = r.Value
                        Case "SHOWTABLES"
                            r.Read()
                            RMConfig.ShowTables = r.Value
                        Case "SHOWDBCOLS"
                            r.Read()
                            RMConfig.ShowDBCols = r.Value
                        Case "SHOWFORMULA"
                            r.Read()
                            RMConfig.ShowFormulas = r.Value
                        Case "SHOWPARAMETERS"
                            r.Read()
                            RMConfig.ShowParameters = r.Value
                        Case "SHOWGROUPS"
                            r.Read()
                            RMConfig.ShowGroups = r.Value
                        Case "SHOWSQL"
                            r.Read()
                            RMConfig.ShowSQL = r.Value
                        Case "SHOWSORT"
                            r.Read()
                            RMConfig.ShowSort = r.Value
                        Case "SHOWPRINTER"
                            r.Read()
                            RMConfig.ShowPrinter = r.Value
                        Case "SHOWEXPORT"
                            r.Read()
                            RMConfig.ShowExport = r.Value
                        Case "SHOWALLVALUES"
                            r.Read()
                            RMConfig.ShowAllValues = r.Value
                            ' ShowOnlyUsed is kept as the opposite of ShowAllValues in the -1/0
                            ' form: a stored 0 gives -1, and any other value gives 0.
                            RMConfig.ShowOnlyUsed = If(RMConfig.ShowAllValues = 0, -1, 0)
                        Case "SUMMARYONLY"
                            r.Read()
                            RMConfig.SummaryOnly = r.Value
                        Case "OUTPUTTEMPLATE"
                            r.Read()
                            RMConfig.OutputTemplate = r.Value
                        Case "USETEMPLATE"
                            r.Read()
                            RMConfig.UseTemplate = r.Value
                        Case "REPORTOWNER"
                            r.Read()
                            RMConfig.ReportOwner = r.Value
                        Case "PROMPTFORPARAMETERS"
                            r.Read()
                            RMConfig.PromptForParameters = r.Value
                        Case "CMSSERVER"
                            r.Read()
                            RMConfig.CMSServer = r.Value
                        Case "CMSUSER"
                            r.Read()
                            RMConfig.CMSUser = r.Value
                        Case "CMSPASSWORD"
                            r.Read()
                            RMConfig.CMSPassword = r.Value
                        Case "CMSLOGINTYPE"
                            r.Read()
                            RMConfig.CMSLoginType = r.Value
                        Case "LOGLEVEL"
                            r.Read()
                            RMConfig.LogLevel = r.Value
                        Case "CONNECTIONSTRING"
                            r.Read()
                            ' Only the connection string has surrounding spaces dropped; every
                            ' other value is stored exactly as read.
                            RMConfig.ConnectionString = Trim(r.Value)
                    End Select
                ' Other node types need no handling. The text of each known element is consumed by
                ' its own Read above, so any text reaching here belongs to an element this method
                ' does not use.
                Case XmlNodeType.Attribute
                Case XmlNodeType.Text
                Case XmlNodeType.CDATA
                Case XmlNodeType.EntityReference
                Case XmlNodeType.Entity
                Case XmlNodeType.ProcessingInstruction
                Case XmlNodeType.Comment
            End Select
        End While
        r.Close()
        ' Runs after the loop so that a DBPath read anywhere in the file is used. A missing, empty
        ' or under-five-character connection string is replaced with a Jet OLE DB one. DBPath must
        ' end in a backslash: for example, DBPath C:\Data\ gives Data
        ' Source=C:\Data\RptMiner5.mdb;.
        If Len(Trim(RMConfig.ConnectionString)) < 5 Then
            RMConfig.ConnectionString = "Provider=Microsoft.JET.OLEDB.4.0;Data Source=" & RMConfig.DBPath & "RptMiner5.mdb" & ";"
        End If
    End Sub

    ''' <summary>
    ''' Sets first-run defaults, making every output folder a ReportMiner folder under the user's
    ''' Documents and creating it if absent. Flags use -1 for on and 0 for off, the integer values
    ''' of VB's True and False. RptPath and the CMS settings are not touched.
    ''' </summary>
    Private Shared Sub InitializeRMConfig()

        RMConfig.DocPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).ToString & "\ReportMiner\"
        If Not System.IO.Directory.Exists(RMConfig.DocPath) Then
            System.IO.Directory.CreateDirectory(RMConfig.DocPath)
        End If
        ' Paths are later joined to file names with no separator, as the connection string below
        ' does, so DocPath must end in a backslash.
        If Right(RMConfig.DocPath, 1) <> "\" Then
            RMConfig.DocPath &= "\"
        End If
        If Not System.IO.Directory.Exists(RMConfig.DocPath) Then
            System.IO.Directory.CreateDirectory(RMConfig.DocPath)
        End If
        ' RmdPath and DBPath copy DocPath after its trailing backslash is ensured, so they end in
        ' one too.
        RMConfig.RmdPath = RMConfig.DocPath
        RMConfig.DBPath = RMConfig.DocPath
        RMConfig.CreateRMDFile = -1
        RMConfig.CreateWordDoc = 0
        RMConfig.UpdateDB = 0
        RMConfig.ShowTOC = -1
        RMConfig.ShowRptSummary = -1
        RMConfig.ShowLayout = -1
        RMConfig.ShowHiddenSections = -1
        RMConfig.ShowTables = -1
        RMConfig.ShowDBCols = -1
        RMConfig.ShowFormulas = -1
        RMConfig.ShowParameters = -1
        RMConfig.ShowGroups = -1
        RMConfig.ShowSQL = 0
        RMConfig.ShowSort = -1
        RMConfig.ShowPrinter = -1
        RMConfig.ShowExport = -1
        RMConfig.ShowAllValues = 0
        RMConfig.SummaryOnly = 0
        RMConfig.OutputTemplate = "Classic"
        RMConfig.UseTemplate = 0
        RMConfig.ReportOwner = ""
        RMConfig.ShowTables = -1
        RMConfig.PromptForParameters = 0
        ' ShowAllValues was set to 0 just above, so this branch leaves ShowOnlyUsed at -1.
        If RMConfig.ShowAllValues = 0 Then
            RMConfig.ShowOnlyUsed = -1
        Else
            RMConfig.ShowOnlyUsed = 0
        End If
        RMConfig.LogLevel = "error"
        ' A connection string that is already set, such as one read earlier, is kept. Only an
        ' empty one gets the Jet default built from the new DBPath.
        If RMConfig.ConnectionString = "" Then
            RMConfig.ConnectionString = "Provider=Microsoft.JET.OLEDB.4.0;Data Source=" & RMConfig.DBPath & "RptMiner5.mdb;"
        End If
    End Sub

    ''' <summary>
    ''' Reads settings from two registry keys under the current user: RptPath from the application
    ''' key, and all the rest from its Extract subkey. Each GetValue names a default that is used
    ''' when the value is missing. If either key is missing, OpenSubKey returns Nothing and the next
    ''' GetValue throws a NullReferenceException to the caller.
    ''' </summary>
    Public Shared Sub GetRMRegSettings()
        Dim rkApp As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Cynedex Group\Report Miner", True)
        ' A key is closed even when a read throws.
        Try

            ' When no RptPath is stored, this defaults to the full path of the running executable.
            RMConfig.RptPath = rkApp.GetValue("RptPath", Application.ExecutablePath)
            ' The first key is closed before rkApp is reused for the subkey, because the Finally
            ' closes only the key that rkApp holds last.
            rkApp.Close()
            rkApp = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Cynedex Group\Report Miner\Extract", True)

            RMConfig.DocPath = rkApp.GetValue("DocPath", Application.StartupPath & "\Output\")
            ' These defaults use DocPath, so it must be read first. With no stored RMDPath or
            ' DBPath, both follow DocPath.
            RMConfig.RmdPath = rkApp.GetValue("RMDPath", RMConfig.DocPath)
            RMConfig.DBPath = rkApp.GetValue("DBPath", RMConfig.DocPath)

            ' GetValue returns Objects, which are converted on assignment to the field types;
            ' registry DWORD values come back as Integer.
            RMConfig.CreateRMDFile = rkApp.GetValue("CreateRMDFile", -1)
            RMConfig.CreateWordDoc = rkApp.GetValue("CreateWordDocument", 0)
            RMConfig.UpdateDB = rkApp.GetValue("UpdateDB", 0)

            RMConfig.ShowTOC = rkApp.GetValue("ShowTOC", -1)
            RMConfig.ShowRptSummary = rkApp.GetValue("ShowRptSummary", -1)
            RMConfig.ShowLayout = rkApp.GetValue("ShowLayout", -1)
            RMConfig.ShowHiddenSections = rkApp.GetValue("ShowHiddenSections", -1)

            RMConfig.ShowTables = rkApp.GetValue("ShowTables", -1)
            RMConfig.ShowDBCols = rkApp.GetValue("ShowDBCols", -1)
            RMConfig.ShowFormulas = rkApp.GetValue("ShowFormula", -1)
            RMConfig.ShowParameters = rkApp.GetValue("ShowParameters", -1)
            RMConfig.ShowGroups = rkApp.GetValue("ShowGroups", -1)
            RMConfig.ShowSQL = rkApp.GetValue("ShowSQL", -1)
            RMConfig.ShowSort = rkApp.GetValue("ShowSort", -1)
            RMConfig.ShowPrinter = rkApp.GetValue("ShowPrinter", -1)
            RMConfig.ShowExport = rkApp.GetValue("ShowExport", -1)
            RMConfig.ShowAllValues = rkApp.GetValue("ShowAllValues", 0)
            RMConfig.SummaryOnly = rkApp.GetValue("SummaryOnly", 0)

            RMConfig.OutputTemplate = rkApp.GetValue("OutputTemplate", "Classic")
            RMConfig.UseTemplate = rkApp.GetValue("UseTemplate", 0)
            RMConfig.ReportOwner = rkApp.GetValue("ReportOwner", "")

            RMConfig.ShowTables = rkApp.GetValue("ShowTables", -1)
            RMConfig.PromptForParameters = rkApp.GetValue("PromptForParameters", 0)

            ' ShowOnlyUsed has no registry value of its own and is always derived here from
            ' ShowAllValues.
            If RMConfig.ShowAllValues = 0 Then
                RMConfig.ShowOnlyUsed = -1
            Else
                RMConfig.ShowOnlyUsed = 0
            End If
        Finally
            If rkApp IsNot Nothing Then rkApp.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes the folder and extract settings back to the same two keys that GetRMRegSettings
    ''' reads. Each level is opened for writing and created if missing. SetValue picks the registry
    ''' value kind from each value's runtime type, so an Integer becomes a DWORD and a String a
    ''' string value. The CMS, log and connection settings are not stored in the registry.
    ''' </summary>
    Public Shared Sub SaveRMRegSettings()
        Dim rkApp As RegistryKey = Registry.CurrentUser
        Dim rkSoftware As RegistryKey = rkApp.OpenSubKey("Software", True)
        Dim rkCynedexGroup As RegistryKey = rkSoftware.OpenSubKey("Cynedex Group", True)
        If rkCynedexGroup Is Nothing Then
            rkCynedexGroup = rkSoftware.CreateSubKey("Cynedex Group")
        End If
        Dim rkReportMiner As RegistryKey = rkCynedexGroup.OpenSubKey("Report Miner", True)
        If rkReportMiner Is Nothing Then
            rkReportMiner = rkCynedexGroup.CreateSubKey("Report Miner")
        End If
        ' RptPath sits on the application key itself, while every other value goes to its Extract
        ' subkey, matching the layout the reader expects.
        rkReportMiner.SetValue("RptPath", RMConfig.RptPath)
        Dim rkExtract As RegistryKey = rkReportMiner.OpenSubKey("Extract", True)
        If rkExtract Is Nothing Then
            rkExtract = rkReportMiner.CreateSubKey("Extract")
        End If

        rkExtract.SetValue("DocPath", RMConfig.DocPath)
        rkExtract.SetValue("RMDPath", RMConfig.RmdPath)
        rkExtract.SetValue("DBPath", RMConfig.DBPath)

        rkExtract.SetValue("CreateRMDFile", RMConfig.CreateRMDFile)
        rkExtract.SetValue("CreateWordDocument", RMConfig.CreateWordDoc)
        rkExtract.SetValue("UpdateDB", RMConfig.UpdateDB)

        rkExtract.SetValue("ShowTOC", RMConfig.ShowTOC)
        rkExtract.SetValue("ShowRptSummary", RMConfig.ShowRptSummary)
        rkExtract.SetValue("ShowLayout", RMConfig.ShowLayout)
        rkExtract.SetValue("ShowHiddenSections", RMConfig.ShowHiddenSections)

        rkExtract.SetValue("ShowTables", RMConfig.ShowTables)
        rkExtract.SetValue("ShowDBCols", RMConfig.ShowDBCols)
        rkExtract.SetValue("ShowFormula", RMConfig.ShowFormulas)
        rkExtract.SetValue("ShowParameters", RMConfig.ShowParameters)
        rkExtract.SetValue("ShowGroups", RMConfig.ShowGroups)
        rkExtract.SetValue("ShowSQL", RMConfig.ShowSQL)
        rkExtract.SetValue("ShowSort", RMConfig.ShowSort)
        rkExtract.SetValue("ShowPrinter", RMConfig.ShowPrinter)
        rkExtract.SetValue("ShowExport", RMConfig.ShowExport)
        rkExtract.SetValue("ShowAllValues", RMConfig.ShowAllValues)
        rkExtract.SetValue("SummaryOnly", RMConfig.SummaryOnly)

        rkExtract.SetValue("OutputTemplate", RMConfig.OutputTemplate)
        rkExtract.SetValue("UseTemplate", RMConfig.UseTemplate)

        rkExtract.SetValue("ReportOwner", RMConfig.ReportOwner)
        rkExtract.SetValue("PromptForParameters", RMConfig.PromptForParameters)

        ' Keys are closed from the innermost out. The HKEY_CURRENT_USER root taken from Registry
        ' is left open.
        rkExtract.Close()
        rkReportMiner.Close()
        rkCynedexGroup.Close()
        rkSoftware.Close()

        rkExtract = Nothing
        rkCynedexGroup = Nothing
        rkSoftware = Nothing
    End Sub


    ''' <summary>
    ''' Writes every setting to the XML file in UTF-16, replacing any file already there, with the
    ''' encoding named in the declaration. The four paths go under Folders and the rest under
    ''' Extract, all inside Settings. Element names must match the Case labels in GetXMLSettings
    ''' after upper-casing, for example ShowFormula for the ShowFormulas field, or the value will
    ''' not be read back.
    ''' </summary>
    Public Shared Sub SaveXMLSettings(ByVal ConfigFileName As String)
        Dim uniEncoding As UnicodeEncoding = New UnicodeEncoding()
        Dim w As XmlTextWriter = New XmlTextWriter(ConfigFileName, uniEncoding)
        w.Formatting = Formatting.Indented
        w.Indentation = 3

        ' Write some compliant XML.
        w.WriteStartDocument()
        w.WriteStartElement("Settings") 'Begin Settings

        w.WriteStartElement("Folders")
        w.WriteElementString("RptPath", RMConfig.RptPath)
        w.WriteElementString("DocPath", RMConfig.DocPath)
        w.WriteElementString("RMDPath", RMConfig.RmdPath)
        w.WriteElementString("DBPath", RMConfig.DBPath)
        w.WriteEndElement()

        w.WriteStartElement("Extract")
        ' Non-string fields are implicitly converted to text for WriteElementString's String
        ' parameter, so -1 is written as the text -1 and read back the same way. An empty or
        ' Nothing value becomes a self-closing element.
        w.WriteElementString("CreateRMDFile", RMConfig.CreateRMDFile)
        w.WriteElementString("CreateWordDoc", RMConfig.CreateWordDoc)
        w.WriteElementString("UpdateDB", RMConfig.UpdateDB)

        w.WriteElementString("ShowTOC", RMConfig.ShowTOC)
        w.WriteElementString("ShowRptSummary", RMConfig.ShowRptSummary)
        w.WriteElementString("ShowLayout", RMConfig.ShowLayout)
        w.WriteElementString("ShowHiddenSections", RMConfig.ShowHiddenSections)

        w.WriteElementString("ShowTables", RMConfig.ShowTables)
        w.WriteElementString("ShowDBCols", RMConfig.ShowDBCols)
        w.WriteElementString("ShowFormula", RMConfig.ShowFormulas)
        w.WriteElementString("ShowParameters", RMConfig.ShowParameters)
        w.WriteElementString("ShowGroups", RMConfig.ShowGroups)
        w.WriteElementString("ShowSQL", RMConfig.ShowSQL)
        w.WriteElementString("ShowSort", RMConfig.ShowSort)
        w.WriteElementString("ShowPrinter", RMConfig.ShowPrinter)
        w.WriteElementString("ShowExport", RMConfig.ShowExport)
        w.WriteElementString("ShowAllValues", RMConfig.ShowAllValues)
        w.WriteElementString("SummaryOnly", RMConfig.SummaryOnly)

        w.WriteElementString("OutputTemplate", RMConfig.OutputTemplate)
        w.WriteElementString("UseTemplate", RMConfig.UseTemplate)

        w.WriteElementString("ReportOwner", RMConfig.ReportOwner)
        w.WriteElementString("PromptForParameters", RMConfig.PromptForParameters)
        w.WriteElementString("CMSServer", RMConfig.CMSServer)
        w.WriteElementString("CMSUser", RMConfig.CMSUser)
        w.WriteElementString("CMSPassword", RMConfig.CMSPassword)
        w.WriteElementString("CMSLoginType", RMConfig.CMSLoginType)
        w.WriteElementString("LogLevel", RMConfig.LogLevel)
        w.WriteElementString("ConnectionString", RMConfig.ConnectionString)


        ' Closes Extract and then Settings. Close flushes the writer and releases the file.
        w.WriteEndElement()
        w.WriteEndElement() 'End Settings
        w.Close()

    End Sub
End Class
