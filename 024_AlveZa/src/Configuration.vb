' Tracks whether the Windows session is locked or a screensaver is running, and works out and
' caches the folder that holds configuration files. The lock flag follows session switch events
' only after AddLockedHandler has been called. The folder comes from the XMLPATH switch in Args,
' or else a Config folder beside the application. ClearDataPath forces the folder to be worked out
' again.
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Namespace [Global]
    Public Class Configuration
        Private Const SPI_GETSCREENSAVERRUNNING As Integer = 114

        <DllImport("user32.dll", CharSet:=CharSet.Auto)>
        Private Shared Function SystemParametersInfo(ByVal uAction As Integer, ByVal uParam As Integer,
                                                     ByRef lpvParam As Boolean, ByVal flags As Integer) _
            As Boolean
        End Function

        Private Shared DataPath As Object = Nothing
        Private Shared Locked As Object = False

        Public Shared Property IsWindowsLocked As Boolean
            Get
                ' Reports locked when the last session event was a lock, or when the screensaver
                ' is running right now; the screensaver is queried on every read.
                Return CBool(Locked Or GetScreenSaverRunning())
            End Get
            Set
                Locked = Value
            End Set
        End Property

        Public Shared Sub AddLockedHandler()
            AddHandler SystemEvents.SessionSwitch,
                       AddressOf SystemEvents_SessionSwitch
        End Sub

        Public Shared Function GetScreenSaverRunning() As Boolean
            Dim IsRunning = False
            ' SystemParametersInfo writes the screensaver state into IsRunning through the ByRef
            ' parameter.
            SystemParametersInfo(SPI_GETSCREENSAVERRUNNING, 0, IsRunning, 0)
            Return IsRunning
        End Function

        Private Shared Sub SystemEvents_SessionSwitch(ByVal sender As Object, ByVal e As SessionSwitchEventArgs)
            If e.Reason = SessionSwitchReason.SessionLock Then
                IsWindowsLocked = True
            ElseIf e.Reason = SessionSwitchReason.SessionUnlock Then
                IsWindowsLocked = False
            End If
        End Sub

        Public Shared Sub ClearDataPath()
            DataPath = Nothing
        End Sub

        Public Shared ReadOnly Property ConfigurationDataPath As String
            Get
                If Not DataPath Is Nothing Then Return CStr(DataPath)

                Dim sAppPath As String = AppDomain.CurrentDomain.BaseDirectory
                If Not sAppPath.EndsWith("\") Then sAppPath &= "\"

                Dim sXMLPath As String = sAppPath & "Config\"
                ' Any character listed by GetInvalidPathChars is removed from the override by
                ' splitting on those characters and joining the pieces.
                If Args.Mappings.ContainsKey("XMLPATH") Then _
                                        sXMLPath = String.Join("", Args.Mappings("XMLPATH").Split(System.IO.Path.GetInvalidPathChars()))

                If Not sXMLPath.EndsWith(System.IO.Path.DirectorySeparatorChar) Then _
                        sXMLPath &= System.IO.Path.DirectorySeparatorChar

                Try
                    If Not Directory.Exists(sXMLPath) Then
                        If Not Directory.CreateDirectory(sXMLPath).Exists Then
                            ' If the folder cannot be created, the default Config folder is
                            ' returned without being cached, so the next read tries again.
                            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config") &
                                                System.IO.Path.DirectorySeparatorChar
                        End If
                    End If
                Catch ex As Exception
                    Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config") &
                                        System.IO.Path.DirectorySeparatorChar
                End Try

                ' Only a folder that already exists or was just created gets cached.
                DataPath = sXMLPath

                Return CStr(DataPath)
            End Get
        End Property
    End Class
End Namespace
