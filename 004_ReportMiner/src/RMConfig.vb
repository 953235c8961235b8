' Holds the program's run settings as shared, process-wide state and decides at start-up whether
' the program runs registered, in demo mode or not at all. Output switches, paths and server login
' details live in private shared fields behind untyped shared properties that any caller can read
' and write. ProtectMe must run first. It resets the two license flags, builds the license object
' and checks the license file, then validates two module codes to set isDemo and isRegistered.
' ShowLicViewer reuses the license object that ProtectMe stored, so it works only after ProtectMe
' has created that object.
Option Compare Text
Option Explicit On

Imports System.IO
Imports System.Security

Imports LicProtector
Imports System.Runtime.InteropServices

Friend Class RMConfig
    ''' <summary>
    ''' Created by ProtectMe and kept for ShowLicViewer. Because it is typed Object, every call on
    ''' it is late-bound. It stays Nothing if ProtectMe has not run or failed before the constructor
    ''' finished.
    ''' </summary>
    Private Shared objLic As Object
    ''' <summary>
    ''' Only ProtectMe writes these two flags. It starts from demo on and registered off, so any
    ''' early exit or exception leaves the program in demo mode and unregistered.
    ''' </summary>
    Private Shared _rmRegistered As Boolean
    Private Shared _rmDemo As Boolean
    ''' <summary>
    ''' The switches are Integer, but their properties declare no type. Assigning a value that
    ''' cannot convert to Integer therefore throws inside the setter.
    ''' </summary>
    Private Shared _CreateWordDoc As Integer
    Private Shared _CreateRMDFile As Integer
    Private Shared _ShowAllValues As Integer
    Private Shared _SummaryOnly As Integer
    Private Shared _ShowTOC As Integer
    Private Shared _ShowRptSummary As Integer
    Private Shared _ShowLayout As Integer
    Private Shared _CondFormulas As Integer
    Private Shared _ShowTables As Integer
    Private Shared _ShowDBCols As Integer
    Private Shared _ShowFormulas As Integer
    Private Shared _ShowParameters As Integer
    Private Shared _ShowGroups As Integer
    Private Shared _ShowSQL As Integer
    Private Shared _ShowSort As Integer
    Private Shared _ShowPrinter As Integer
    Private Shared _ShowExport As Integer
    Private Shared _ShowHiddenSections As Integer
    Private Shared _PromptForParameters As Integer
    Private Shared _UpdateDB As Integer
    ''' <summary>
    ''' Paths and text settings are stored exactly as assigned, with no checks that they exist or
    ''' are non-empty.
    ''' </summary>
    Private Shared _RmdPath As String
    Private Shared _DocPath As String
    Private Shared _DBPath As String
    Private Shared _OutputTemplate As String
    Private Shared _UseTemplate As Integer
    Private Shared _RptPath As String
    Private Shared _ReportOwner As String
    Private Shared _ShowOnlyUsed As Integer
    Private Shared _CMSServer As String
    Private Shared _CMSUser As String
    ''' <summary>
    ''' Kept as plain text in a shared field for the whole life of the process, readable by any
    ''' caller.
    ''' </summary>
    Private Shared _CMSPassword As String
    Private Shared _CMSLoginType As String

    Private Shared _LogLevel As String
    Private Shared _ConnectionString As String


    ''' <summary>
    ''' With no As clause, this returns an Object wrapping the Boolean. It stays False until
    ''' ProtectMe gets a zero code for the second module code.
    ''' </summary>
    Public Shared ReadOnly Property isRegistered()
        Get
            Return _rmRegistered
        End Get
    End Property

    ''' <summary>
    ''' Reads False until ProtectMe runs, because the field starts at the Boolean default and only
    ''' ProtectMe sets it to True.
    ''' </summary>
    Public Shared ReadOnly Property isDemo()
        Get
            Return _rmDemo
        End Get
    End Property

    Public Shared Property CreateWordDoc()
        Get
            Return _CreateWordDoc
        End Get
        Set(ByVal value)
            _CreateWordDoc = value
        End Set
    End Property
    Public Shared Property CreateRMDFile()
        Get
            Return _CreateRMDFile
        End Get
        Set(ByVal value)
            _CreateRMDFile = value
        End Set
    End Property
    Public Shared Property ShowAllValues()
        Get
            Return _ShowAllValues
        End Get
        Set(ByVal value)
            _ShowAllValues = value
        End Set
    End Property
    Public Shared Property SummaryOnly()
        Get
            Return _SummaryOnly
        End Get
        Set(ByVal value)
            _SummaryOnly = value
        End Set
    End Property

    Public Shared Property ShowTOC()
        Get
            Return _ShowTOC
        End Get
        Set(ByVal value)
            _ShowTOC = value
        End Set
    End Property
    Public Shared Property ShowRptSummary()
        Get
            Return _ShowRptSummary
        End Get
        Set(ByVal value)
            _ShowRptSummary = value
        End Set
    End Property
    Public Shared Property ShowLayout()
        Get
            Return _ShowLayout
        End Get
        Set(ByVal value)
            _ShowLayout = value
        End Set
    End Property
    Public Shared Property CondFormulas()
        Get
            Return _CondFormulas
        End Get
        Set(ByVal value)
            _CondFormulas = value
        End Set
    End Property
    Public Shared Property ShowTables()
        Get
            Return _ShowTables
        End Get
        Set(ByVal value)
            _ShowTables = value
        End Set
    End Property
    Public Shared Property ShowDBCols()
        Get
            Return _ShowDBCols
        End Get
        Set(ByVal value)
            _ShowDBCols = value
        End Set
    End Property
    Public Shared Property ShowFormulas()
        Get
            Return _ShowFormulas
        End Get
        Set(ByVal value)
            _ShowFormulas = value
        End Set
    End Property
    Public Shared Property ShowParameters()
        Get
            Return _ShowParameters
        End Get
        Set(ByVal value)
            _ShowParameters = value
        End Set
    End Property
    Public Shared Property ShowGroups()
        Get
            Return _ShowGroups
        End Get
        Set(ByVal value)
            _ShowGroups = value
        End Set
    End Property
    Public Shared Property ShowSQL()
        Get
            Return _ShowSQL
        End Get
        Set(ByVal value)
            _ShowSQL = value
        End Set
    End Property
    Public Shared Property ShowSort()
        Get
            Return _ShowSort
        End Get
        Set(ByVal value)
            _ShowSort = value
        End Set
    End Property
    Public Shared Property ShowPrinter()
        Get
            Return _ShowPrinter
        End Get
        Set(ByVal value)
            _ShowPrinter = value
        End Set
    End Property
    Public Shared Property ShowExport()
        Get
            Return _ShowExport
        End Get
        Set(ByVal value)
            _ShowExport = value
        End Set
    End Property
    Public Shared Property ShowHiddenSections()
        Get
            Return _ShowHiddenSections
        End Get
        Set(ByVal value)
            _ShowHiddenSections = value
        End Set
    End Property

    Public Shared Property PromptForParameters()
        Get
            Return _PromptForParameters
        End Get
        Set(ByVal value)
            _PromptForParameters = value
        End Set
    End Property

    Public Shared Property UpdateDB()
        Get
            Return _UpdateDB
        End Get
        Set(ByVal value)
            _UpdateDB = value
        End Set
    End Property

    Public Shared Property RmdPath()
        Get
            Return _RmdPath
        End Get
        Set(ByVal value)
            _RmdPath = value
        End Set
    End Property

    Public Shared Property DocPath()
        Get
            Return _DocPath
        End Get
        Set(ByVal value)
            _DocPath = value
        End Set
    End Property

    Public Shared Property DBPath()
        Get
            Return _DBPath
        End Get
        Set(ByVal value)
            _DBPath = value
        End Set
    End Property

    Public Shared Property OutputTemplate()
        Get
            Return _OutputTemplate
        End Get
        Set(ByVal value)
            _OutputTemplate = value
        End Set
    End Property

    Public Shared Property UseTemplate()
        Get
            Return _UseTemplate
        End Get
        Set(ByVal value)
            _UseTemplate = value
        End Set
    End Property

    Public Shared Property RptPath()
        Get
            Return _RptPath
        End Get
        Set(ByVal value)
            _RptPath = value
        End Set
    End Property

    Public Shared Property ReportOwner()
        Get
            Return _ReportOwner
        End Get
        Set(ByVal value)
            _ReportOwner = value
        End Set
    End Property

    Public Shared Property ShowOnlyUsed()
        Get
            Return _ShowOnlyUsed
        End Get
        Set(ByVal value)
            _ShowOnlyUsed = value
        End Set
    End Property
    Public Shared Property CMSServer()
        Get
            Return _CMSServer
        End Get
        Set(ByVal value)
            _CMSServer = value
        End Set
    End Property
    Public Shared Property CMSUser()
        Get
            Return _CMSUser
        End Get
        Set(ByVal value)
            _CMSUser = value
        End Set
    End Property
    Public Shared Property CMSPassword()
        Get
            Return _CMSPassword
        End Get
        Set(ByVal value)
            _CMSPassword = value
        End Set
    End Property
    Public Shared Property CMSLoginType()
        Get
            Return _CMSLoginType
        End Get
        Set(ByVal value)
            _CMSLoginType = value
        End Set
    End Property
    ''' <summary>
    ''' Throws a NullReferenceException if ProtectMe has not yet created the license object.
    ''' Otherwise it returns True whatever the viewer does.
    ''' </summary>
    Public Shared Function ShowLicViewer() As Boolean
        objLic.ShowLicViewer()
        Return True
    End Function
    Public Shared Property LogLevel()
        Get
            Return _LogLevel
        End Get
        Set(ByVal value)
            _LogLevel = value
        End Set
    End Property
    Public Shared Property ConnectionString()
        Get
            Return _ConnectionString
        End Get
        Set(ByVal value)
            _ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Returns False when result stays 0 and True when it ends as 1 or -1. For example, a license
    ''' file that cannot be prepared gives a nonzero PrepareAndCheck code, so result stays 0, the
    ''' method returns False and isDemo remains True.
    ''' </summary>
    Public Shared Function ProtectMe() As Boolean
        Dim retval As Integer
        Dim result As Integer = 0
        Dim errMsg As String
        Dim tmsg As String = ""
        Const licRMS As String = "RMS001"
        Const licDMO As String = "RMS002"

        Dim ptrpass As IntPtr
        Dim pass As SecureString
        Dim fName As String


        ' The password is appended character by character into a SecureString and sealed
        ' read-only. It is exposed only briefly, as an unmanaged BSTR, for the license file check.
        pass = New SecureString

        For Each ch As Char In "LICENSE_FILE_PASSWORD"
            pass.AppendChar(ch)
        Next
        pass.MakeReadOnly()

        ' Resetting the flags and the license object means a repeated call starts from the same
        ' demo, unregistered state.
        retval = 0
        _rmDemo = True
        _rmRegistered = False
        objLic = Nothing

        'Protect Me by checking Report Miner Sub Modules
        Try
            ' Any exception from here on, including failures in late-bound calls, lands in the
            ' Catch. The Catch shows the message and leaves result at 0, so the method returns
            ' False.
            objLic = New LicProtectorEXE400Class
            objLic.SecurityLevel = 1
            objLic.SetLanguage("0")
            objLic.SetRegisterLanguages("1;2;3;4;6;7;8;9;10;11;12;13;14")
            objLic.CheckSysdateChanged = True

            retval = objLic.SetRegisterLicTransfer(True, "default", "This is Sam, how can I help you?")
            retval = objLic.SetNewsletter(1, "Report Miner Newsletter")
            Dim rmPath As String
            ' CodeBase is a file URI, so the directory text still begins with the scheme. Dropping
            ' six characters turns file:\C:\Apps into C:\Apps, and a shorter string throws into
            ' the Catch.
            rmPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.CodeBase)
            rmPath = rmPath.Substring(6, Len(rmPath) - 6)
            objLic.SetRegisterSettings(rmPath & "\Report_Miner_Logo_4.jpg", True, True, "Sample Software Group", "Report Miner Suite", True, _
                True, "activation@vendor.example", "Registration request for ReportMiner Suite", False, "", False, "", _
                "Your registration information is sent to our Activation Center. Please allow 1 to 2 business days to send an unlock key.", 0, _
                "http://www.vendor.example/Purchase", "http://www.helpserver.biz/onlinehelp/lp/easygo/3.0/activationhelp/index.html", "", 1, 1, "support@vendor.example", False)

            ptrpass = Marshal.SecureStringToBSTR(pass)
            ' The license file sits in a fixed subfolder of the all-users application data folder,
            ' so every account on the machine reads the same file.
            fName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData).ToString & "\ReportMiner\ReportMiner.lic"

            ' PtrToStringBSTR builds a managed string from the buffer for this call. ZeroFreeBSTR
            ' then wipes and releases the unmanaged buffer.
            retval = objLic.PrepareAndCheck(fName, Marshal.PtrToStringBSTR(ptrpass), licRMS, "", True, False, tmsg)
            Marshal.ZeroFreeBSTR(ptrpass)

            ' A nonzero code means the license file could not be prepared. The user sees an
            ' informational notice, and Exit Try skips the module checks with result still 0.
            If retval <> 0 Then
                errMsg = "Returncode: " & retval.ToString & ". "
                errMsg = errMsg + objLic.GetErrorMessage(retval)

                errMsg = "Thank you for reviewing Report Miner.  Please visit http://www.vendor.example for additional information."
                MessageBox.Show(errMsg, "Report Miner", MessageBoxButtons.OK, MessageBoxIcon.Information)
                result = 0
                Exit Try
            End If

            Dim rmDollar As Integer = 0
            tmsg = ""

            ' Under Option Compare Text, a Like pattern with no wildcards matches only the exact
            ' text 5. This block therefore runs only when the license object reports that version.
            If objLic.appversion Like "5" Then
                retval = objLic.ValidateEx(licRMS, "", True, tmsg)
                rmDollar = objLic.AddModule("RMS002", "Report Miner Suite Authorized Users", 1, 1, False, 0, 0, 0, "27", True, 0, 0, 2, 1)
                retval = objLic.SetVal("", "VER", "5.2")
            End If

            ' Validates the first module code. Zero clears demo mode and any other code keeps it,
            ' without affecting the return value.
            retval = objLic.ValidateEx(licRMS, "", True, tmsg)

            If retval = 0 Then
                _rmDemo = False
            Else
                _rmDemo = True
            End If

            ' The second code decides the result. A code of 0 marks the program registered with
            ' result -1. A code of 1 gives result 1 and sets DMO to False on that module. A code
            ' of 32 forces demo with result 1 and a notice. Any other code shows the code and its
            ' message and leaves result 0. For example, first code 0 and second code 32 gives
            ' isDemo True, isRegistered False and a return of True.
            retval = objLic.ValidateEx(licDMO, "", True, tmsg)

            If retval = 0 Then
                result = -1
                _rmRegistered = True
            ElseIf retval = 1 Then
                result = 1
                rmDollar = objLic.setval(licDMO, "DMO", False)
            ElseIf retval = 32 Then
                result = 1
                _rmDemo = True
                MessageBox.Show("There are no free user licenses for Report Miner.  Report Miner will continue in DEMO mode", "Report Miner Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                result = 0
                errMsg = "Returncode: " & retval.ToString & ". "
                errMsg = errMsg + objLic.GetErrorMessage(retval)
                MessageBox.Show(errMsg, "Report Miner Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


        Catch ex As Exception
            MessageBox.Show("Error validating licence: " & ex.Message, "Report Miner Suite", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Both 1 and -1 count as success, so callers learn only whether to continue. Demo or
        ' registered status comes from isDemo and isRegistered.
        If result = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

End Class
