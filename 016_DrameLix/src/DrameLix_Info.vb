''' <summary>
''' The notifier's shared state: its main window (Nothing when the engine hosts it), debug mode and the
''' event log, which goes to the main window's activity log, or to the console without one.
''' </summary>
Public Class DrameLix_Info

    Public Enum LogLevel
        Severe
        ErrorEvent
        Notification
        Debug
    End Enum

    Private Shared chInstance As DrameLix_Info = Nothing
    Private Shared ReadOnly _lock As New Object()
    Public Shared Function getInstance() As DrameLix_Info
        SyncLock _lock
            If chInstance Is Nothing Then chInstance = New DrameLix_Info
            Return chInstance
        End SyncLock
    End Function

    Public MainForm As frmDrameLix = Nothing
    ''' <summary>
    ''' Debug events are logged only in debug mode.
    ''' </summary>
    Public DebugMode As Boolean = False

    ''' <summary>
    ''' fromMail is True for the mail sender's events; they are logged the same way.
    ''' </summary>
    Public Sub LogEvent(ByVal message As String, ByVal level As LogLevel, ByVal fromMail As Boolean)
        If level = LogLevel.Debug AndAlso Not DebugMode Then Return
        If MainForm IsNot Nothing Then
            MainForm.DisplayMessage(message, level)
        Else
            Console.WriteLine(level.ToString() & ": " & message)
        End If
    End Sub
End Class
