' Sends each given message to a class-named log4net logger at Debug level.
Imports log4net

Public Class LogHelper
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(GetType(LogHelper))

    Public Sub DoIt(ByVal logMessage As String)

        ' Messages appear only when Debug is enabled for this logger.
        log.Debug(logMessage)

    End Sub
End Class
