' Stand-in for LicProtector, the COM licence component the program checks its licence with
' (RMConfig.ProtectMe, RMConfig.ShowLicViewer). It cannot be had here, and the licence check stays
' in force: this stand-in always refuses. No check it offers passes, whatever the file, password,
' module, date or setting; every check returns NoLicence with a message saying so. It holds only
' the members RMConfig calls (late-bound, on an Object).
Imports System.Windows.Forms

Namespace LicProtector

    Public Class LicProtectorEXE400Class
        ''' <summary>The code every check returns: there is no licence.</summary>
        Public Const NoLicence As Integer = -1
        Private Const NoLicenceText As String = "No licence is available: this licence component grants none."

        Public Property SecurityLevel() As Integer
        Public Property CheckSysdateChanged() As Boolean

        ''' <summary>The version of the licence; there is none, so it is empty.</summary>
        Public ReadOnly Property appversion() As String
            Get
                Return ""
            End Get
        End Property

        Public Sub SetLanguage(ByVal language As String)
        End Sub

        Public Sub SetRegisterLanguages(ByVal languages As String)
        End Sub

        Public Function SetRegisterLicTransfer(ByVal allow As Boolean, ByVal name As String, ByVal text As String) As Integer
            Return 0
        End Function

        Public Function SetNewsletter(ByVal mode As Integer, ByVal title As String) As Integer
            Return 0
        End Function

        Public Sub SetRegisterSettings(ByVal logoFile As String, ByVal option1 As Boolean, ByVal option2 As Boolean, ByVal company As String, ByVal product As String,
                                       ByVal option3 As Boolean, ByVal option4 As Boolean, ByVal email As String, ByVal subject As String, ByVal option5 As Boolean,
                                       ByVal text1 As String, ByVal option6 As Boolean, ByVal text2 As String, ByVal message As String, ByVal number1 As Integer,
                                       ByVal purchaseUrl As String, ByVal helpUrl As String, ByVal text3 As String, ByVal number2 As Integer, ByVal number3 As Integer,
                                       ByVal supportEmail As String, ByVal option7 As Boolean)
        End Sub

        Public Function PrepareAndCheck(ByVal licenceFile As String, ByVal password As String, ByVal moduleCode As String, ByVal text As String,
                                        ByVal option1 As Boolean, ByVal option2 As Boolean, ByRef message As String) As Integer
            message = NoLicenceText
            Return NoLicence
        End Function

        Public Function ValidateEx(ByVal moduleCode As String, ByVal text As String, ByVal option1 As Boolean, ByRef message As String) As Integer
            message = NoLicenceText
            Return NoLicence
        End Function

        Public Function AddModule(ByVal moduleCode As String, ByVal moduleName As String, ByVal number1 As Integer, ByVal number2 As Integer, ByVal option1 As Boolean,
                                  ByVal number3 As Integer, ByVal number4 As Integer, ByVal number5 As Integer, ByVal text As String, ByVal option2 As Boolean,
                                  ByVal number6 As Integer, ByVal number7 As Integer, ByVal number8 As Integer, ByVal number9 As Integer) As Integer
            Return NoLicence
        End Function

        Public Function SetVal(ByVal moduleCode As String, ByVal key As String, ByVal value As Object) As Integer
            Return NoLicence
        End Function

        Public Function GetErrorMessage(ByVal code As Integer) As String
            Return NoLicenceText
        End Function

        Public Sub ShowLicViewer()
            MessageBox.Show("There is no licence.", "Licence", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub
    End Class

End Namespace
