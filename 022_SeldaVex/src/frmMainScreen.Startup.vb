Imports System.ComponentModel
Imports System.Threading
Imports TelraNix
Imports AlveZa
Imports JumpListHelpers
Imports BeltadorCommunications
Imports DataservAnalytics
Imports System.IO
Imports Oracle.ManagedDataAccess.Types
Imports BeltadorManualOperations
Imports BeltadorLookup

''' <summary>
''' Main HMI Screen
''' </summary>
Partial Public Class frmMainScreen
    Inherits JumpListMainFormBase

    Private Shared msInstance As frmMainScreen = Nothing
    Private Shared newLock As New Object

    Private WithEvents TagHandler As TagHandler = TagHandler.GetInstance()

    'Declare SecurityManager class object
    Private WithEvents SecurityManager As TormeMex.SecurityManager

    Private WithEvents FirstPassUpdateTimer As Timers.Timer

    'Name of the HMI
    Public Property HmiName As String
        Get
            Return _HmiName
        End Get

        'Returns string if the HMI is a CoC
        Set(value As String)
            _HmiName = value
        End Set
    End Property

    'This exposes the instance so it can be used if already created elsewhere
    Public Shared Function getInstance() As frmMainScreen
        ' The lock keeps two threads from both creating a form while msInstance is still
        ' Nothing. The constructor also assigns msInstance itself.
        SyncLock newLock
            If msInstance Is Nothing Then
                msInstance = New frmMainScreen
            End If
        End SyncLock
        Return msInstance
    End Function

    Public Shared Function Exists() As Boolean
        If msInstance Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Property CurrentScreen As String
        Get
            Return sScreenFile
        End Get

        'Set the current screen file
        Set(value As String)
            Dim caller As DataSet

            ' .Result blocks the calling thread until the dataset task has finished.
            caller = ControlHandler.GenerateScreenDataSet.Result

            ' Off the UI thread, the toggle and load are run through Invoke, and the setter
            ' returns once they complete. ScreenLock is taken only on the path below.
            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              ToggleEdit(False, caller)
                              LoadScreenFromFile(value)
                          End Sub)
                Return
            End If

            SyncLock ScreenLock
                Try
                    ' Edit mode is switched off before the new screen is loaded, so the screen
                    ' opens in run mode.
                    ToggleEdit(False, caller)
                    LoadScreenFromFile(value)
                Catch ex As Exception

                End Try

            End SyncLock
        End Set
    End Property

    ReadOnly Property InitialRunScreenFile As String
        Get
            Return sRunScreenFile
        End Get
    End Property

    ReadOnly Property InitialServiceModeScreenFile As String
        Get
            Return sServiceScreenFile
        End Get
    End Property

    ReadOnly Property InitialHMISettingsFile As String
        Get
            Return sHMISettingFile
        End Get
    End Property

    Public ReadOnly Property ExitCalled As Boolean
        Get
            Return _ExitCalled
        End Get
    End Property

    'String containing tag for display of main HMI screen in run mode
    Private sRunModeTag As String = "TAGGROUP::STREAMBLOCK::TAG::Stream Mode"
    Private InServiceModeTag As String = ""
    Public Property RunModeTag As String
        Get
            Return sRunModeTag
        End Get
        Set(value As String)
            sRunModeTag = value
        End Set
    End Property

    'Array containing DS values that equal a status of "service mode"
    Private sServiceModeValues As New List(Of String) From {"3"}
    Private sAutoModeValues As New List(Of String) From {"1"}
    Private sManualModeValue As String = "2"

    Public ReadOnly Property AutoModeValues As List(Of String)
        Get
            Return sAutoModeValues
        End Get
    End Property

    Public Sub AddToRunModeValues(ByVal value As String)
        ' Duplicates are ignored and insertion order is kept. ModeState is taken from the
        ' first entry when the form is created, so later additions do not change it.
        If (Not sAutoModeValues.Contains(value)) Then sAutoModeValues.Add(value)
    End Sub

    Public ReadOnly Property ServiceModeValues As List(Of String)
        Get
            Return sServiceModeValues
        End Get
    End Property

    Public Sub AddToServiceModeValues(ByVal value As String)
        ' Duplicates are ignored.
        If (Not sServiceModeValues.Contains(value)) Then sServiceModeValues.Add(value)
    End Sub

    Public Property ManualModeValue As String
        Get
            Return sManualModeValue
        End Get
        Set(value As String)
            sManualModeValue = value
        End Set
    End Property

    'Values used for DS networking
    Dim host As String = ""
    Dim port As String = ""

    'Flag to indicate if main screen has been loaded
    Dim bScreenLoaded As Boolean = False


    ''' <summary>
    '''ScreenFile String is file name of main screen displayed to user on main screen
    ''' </summary>
    ''' <remarks></remarks>
    Private sScreenFile As String = "SCREEN.xml"
    Private sServiceScreenFile As String = "SERVICESCREEN.xml"
    Private sRunScreenFile As String = "SCREEN.xml"
    Private sHMISettingFile As String = "HMI_SETTINGS.XML"

    'Holds Startup Properties
    Public ModeState As Integer = CInt(sAutoModeValues(0))
    Public ScreenLock As New Object
    Public ModeLock As New Object

    ''' <summary>
    ''' Is the screen currently in the process of loading
    ''' </summary>
    ''' <remarks></remarks>
    Private _isLoadingScreen As Boolean = False


    ''' <summary>
    ''' Boolean variable to denote user changing mainscreen
    ''' </summary>
    ''' <remarks></remarks>
    Private _UserChangedScreen As Boolean = False


    Private _workOrderOpenTagEdgeLock As New Object
    Private _workOrderOpenLastOpenByFullName As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Property IsLoadingScreen As Boolean
        Get
            Return _isLoadingScreen
        End Get
    End Property

    'Sets flag for tracking whether the form has been shown before or not.
    Dim bHasShown As Boolean = False

    'This exposes the instance Singleton
    Private formLock As New Object
    Private tagUpdating As Integer

    'This checks to see whether or not the form has previously been instantiated
    Dim hasBeenOpen As Boolean = False

    'Declare ControlHandler class object

    'Create FileHandler class

    ''' <summary>
    ''' Interval in milliseconds for the first-pass update timer.
    ''' </summary>
    Private FirstPassInterval As Integer = 1000
    Private FirstPassCount As Integer = 0

    Private CustomizationHandler As CustomizationHandler = CustomizationHandler.GetInstance

    Dim UseDiffTaglist As Boolean = True
    Dim UseVerboseLog As Boolean = False


    'Prior to processing, STEP value
    Private stepTag As String = "TAGGROUP::LeakStreams::TAG::DSLeakTest1.STREAM[1]"
    Private stepValue As String = "11"

    Private loadpanelLock As New Object

    Private _ExitCalled As Boolean = False
    Private startStopWatch As Stopwatch = New Stopwatch


    'DSEnd200 remote test support snifffer. Indicates if the remote test sniffer has been started on DSE.
    Private _SnifferTestSupportStarted As Boolean = False
    'DSE200 remote test support snifffer. Used as a lock for the _SnifferTestSupportStarted variable.
    Private _SnifferEnabledLock As New Object

    'Holds the parent menu item when opened by the user

    Private lastCmdKey As Date = Now

    Private ScreenShotLock As New Object

    Public Sub New()

        Try
            'Launch message
            Try
                AlveZa.Log.GetInstance().AddLogItem($"frmMainScreenCreation. {Environment.StackTrace}", LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
            Catch ee As Exception

            End Try

            startStopWatch.Start()

            Try
                Analytics.Instance.Start("YOUR_ANALYTICS_APP_ID")
            Catch ee As Exception
            End Try

            'Set pointer to the instance
            msInstance = Me
            InitializeComponent()

            'Sets the name for the HMI. Used to transfer the HMI name to the CoC and DVR values for identification
            Dim hmiScreen As Screen = Screen.FromControl(Me)
            Dim screenIndex As Integer = Array.IndexOf(Screen.AllScreens, hmiScreen)
            ' & binds looser than +, so the index is incremented before joining. Example:
            ' machine "PC" on the second monitor (index 1) gives "PC#2". If the form's screen
            ' is not found, IndexOf returns -1 and the name ends in "#0". A /NAME argument
            ' overrides this, because ProcessCommandLineArgs runs next.
            HmiName = Environment.MachineName & "#" & screenIndex + 1


            ' Must run after InitializeComponent, so /DISPLAY can move the form. It must also
            ' run before the connection, tag and security setup below, since they read host,
            ' port and the screen file names it sets.
            ProcessCommandLineArgs()

            If host = "" Then
                DSEConnectionHandler = DSEConnectionHandler.getInstance("localhost", 19336)
            ElseIf port = "" Then
                DSEConnectionHandler = DSEConnectionHandler.getInstance(host, 19336)
            Else
                DSEConnectionHandler = DSEConnectionHandler.getInstance(host, port)
            End If

            AddHandler JumpListCommandReceived, AddressOf MainForm_JumpListCommandReceived
            AddHandler Application.ThreadException, AddressOf Main_UIThreadException

            'Adds a global handler to attach to exceptions raised in the processing thread
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf CurrentDomain_UnhandledExcpetion

            'SYSTEM STATUS FORM
            Dim sysStatus As frmStatus = FormHandler.getInstance.SystemStatus()
            Dim sysStatusName = sysStatus.Name

            'Setup main panel
            SetupMainScreen()

            'Setup ControlHandler
            ControlHandler = ControlHandler.GetInstance(doMainScreen)
            GridSizeToolStripMenuItem.Text = "Grid Size: " + ControlHandler.GridSize.ToString()


            'Grouped setup items
            TagHandler.Host(host)
            ' If(port, "") passes an empty string rather than Nothing to TagHandler.
            TagHandler.Port(If(port, ""))

            Try
                AlveZa.Log.GetInstance.AddLogItem($"Stopwatch Time - Starting File Handler {startStopWatch.ElapsedMilliseconds}ms.", LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
            Catch ee As Exception

            End Try
            FileHandler = FileHandler.getInstance
            Try
                AlveZa.Log.GetInstance.AddLogItem($"Stopwatch Time - Finished File Handler {startStopWatch.ElapsedMilliseconds}ms.", LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
            Catch ee As Exception

            End Try

            FileHandler.getInstance.AddFileToRefreshList(Me.sScreenFile)
            FileHandler.getInstance.AddFileToRefreshList(Me.sServiceScreenFile)
            FileHandler.getInstance.AddFileToRefreshList(Me.sHMISettingFile)

            Try
                AlveZa.Log.GetInstance.LogPath = System.IO.Path.Combine(FileHandler.getInstance.LOG_FILE_PATH)

                DSEConnectionHandler.getInstance("localhost", 19336).LogToEngineAsync($"HMI Launched at {Now.ToString("O")}.", 64)

                AlveZa.Log.GetInstance.AddLogItem($"Stopwatch Time - New till Launch Log {startStopWatch.ElapsedMilliseconds}ms.", LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)

            Catch ee As Exception

            End Try

            CustomizationHandler.FilePath = System.IO.Path.Combine(FileHandler.ACTIVE_FILE_PATH, "Customizations.xml")

            Dim logDirectory As New IO.DirectoryInfo(FileHandler.getInstance.LOG_FILE_PATH)
            ' Deletes CommandLog_ files whose last write is more than one day old. Example: a
            ' file written 30 hours ago is 1.25 days old and is removed. StartsWith here is
            ' case-sensitive. This loop has no local Try, so a failed delete ends up in the
            ' outer handler and terminates the process.
            For Each logFile As IO.FileInfo In logDirectory.GetFiles()
                If logFile.Name.StartsWith("CommandLog_") Then
                    If (Now - logFile.LastWriteTime).TotalDays > 1 Then
                        IO.File.Delete(logFile.FullName)
                    End If
                End If
            Next
            ' Check if SecurityManager is null allows us to re-render without reseting SecurityManager
            GenerateCustomizationMainFormMenuItems()
            ' Remote mode, host and port are applied only when no SecurityManager instance
            ' existed yet. An existing instance keeps its own settings.
            If SecurityManager Is Nothing Then
                ' Generate Security Manager
                If TormeMex.SecurityManager.Exists Then
                    SecurityManager = TormeMex.SecurityManager.getInstance()
                Else
                    SecurityManager = TormeMex.SecurityManager.getInstance()
                    SecurityManager.Mode = TormeMex.SecurityManager.Location_Mode.Remote
                    SecurityManager.RemoteHost = host
                    SecurityManager.RemotePort = port
                End If
            End If
            'Updated to a simple check here, as it will just exit the method if static creds are empty by default
            If Not String.IsNullOrWhiteSpace(SecurityStaticUsername) AndAlso Not String.IsNullOrWhiteSpace(SecurityStaticPass) Then
                ' Blocks construction until the sign-in attempt returns. It runs only when
                ' both /USERNAME and /PASSWORD were given with non-blank values.
                SecurityManager.BlockingAttemptStaticLogin(SecurityStaticUsername, SecurityStaticPass)
            End If

            'Pull in .CCS files and load into DS Engine
            Try
                AlveZa.Log.GetInstance.AddLogItem($"Stopwatch Time - Starting Processing Files {startStopWatch.ElapsedMilliseconds}ms.", LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
            Catch ee As Exception

            End Try

            ReprocessAnalogCalibration()
            ReprocessTableAnnotations()
            ' We need all screens pre-loaded otherwise some bugs can creep in
            PopulateChangeScreenMenuItems()

            Try
                AlveZa.Log.GetInstance.AddLogItem($"Stopwatch Time - Finished Processing Files {startStopWatch.ElapsedMilliseconds}ms.", LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
            Catch ee As Exception
            End Try


            LoggedInUserChanged()

            ' Under mono a tick that waits on the UI thread holds a pool thread, and the pool grows slowly: a tick that
            ' comes while the last one still runs is skipped, so waiting ticks cannot starve the UI thread's web requests.
            AddHandler ControlHandler.GetInstance.RefreshTimer.Elapsed, Sub()
                                                                            If Threading.Interlocked.Exchange(tagUpdating, 1) = 1 Then Return
                                                                            Try : ProcessTagUpdates() : Finally : tagUpdating = 0 : End Try
                                                                        End Sub
            AddHandler ControlHandler.GetInstance.RefreshTimer.Elapsed, AddressOf ProcessLoginUserChanged

            ' Together with the styles below, this paints through an off-screen buffer to
            ' reduce flicker. UpdateStyles applies the changed styles.
            Me.DoubleBuffered = True
            Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
            Me.UpdateStyles()
            MainMenuStrip.Renderer = New MyToolStripRenderer()

            Try
                PreventScreenLock()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Any failure during setup shows the message and stack trace. The End statement
            ' then stops the process at once, without normal form closing.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            End
        End Try

        Try
            AlveZa.Log.GetInstance.AddLogItem($"Stopwatch Time - New till end of New {startStopWatch.ElapsedMilliseconds}ms.", LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
        Catch ee As Exception

        End Try

        ' Runs CheckAndUpdateCacheFailures every 10 seconds for the life of the process. The
        ' loop has no exit condition.
        Task.Run(Sub()
                     While True
                         CheckAndUpdateCacheFailures()
                         Thread.Sleep(10000)
                     End While
                 End Sub)

        ' msInstance was set to this form earlier in the constructor, so this returns the form
        ' being built rather than creating another.
        getInstance().MainMenuStrip.PerformLayout()
    End Sub


    Private Sub MainForm_JumpListCommandReceived(sender As Object, e As CommandEventArgs)
        Analytics.Instance.[Event]("Jump List Command", "Name", e.CommandName)

        Select Case e.CommandName
            Case "RestartEngine"
                ' Only sends the request; it does not wait for the engine to restart.
                DSEConnectionHandler.Write("GET /Restart")
            Case "ShowEngine"
                DSEConnectionHandler.Write("GET /TOGGLEVISIBILITY?ForceShow=TRUE")
                ' Gives the show request a second before the HMI closes.
                Thread.Sleep(1000)
                CloseHMI()
            Case "CloseAll"
                ' Every process with this name is killed, including engines started by other
                ' HMIs.
                For Each engineProcess As Process In Process.GetProcessesByName("AlveZa")
                    Try
                        engineProcess.Kill()
                        engineProcess.WaitForExit()
                    Catch e1 As Win32Exception

                    Catch e2 As InvalidOperationException

                    End Try
                Next
                ' Ends with code -1 without closing forms normally.
                Environment.[Exit](-1)
        End Select
    End Sub

    'Exposing this so we can track and log unhandled exceptions as soon as they happen.
    Private Sub CurrentDomain_UnhandledExcpetion(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        ' Logged before the message is built, so the record exists even if the display fails.
        ' This handler cannot keep the process alive: when e.IsTerminating is True, the
        ' runtime ends the process after it returns.
        Dim ex As Exception = e.ExceptionObject
        AlveZa.Log.GetInstance().AddLogItem($"Unhandled Exception was thrown: {ex.Message}", LogItem.BeltadorEvents.GenericLoggedError, ex.Message, ex.StackTrace, LogLevel.Info)

        Try
            Dim msg As New BeltadorMessaging.MessageDisplay($"Global Unhandled Exception: {ex.Message}", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
        Catch ee As Exception

        End Try
    End Sub

    'Exposing this so we can track and log unhandled exceptions as soon as they happen.
    Private Sub Main_UIThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        ' Exceptions from the UI message loop arrive here instead of the default Windows Forms
        ' dialog. The application keeps running after this handler returns.
        Dim ex As Exception = e.Exception
        AlveZa.Log.GetInstance().AddLogItem($"Unhandled Thread Exception was thrown: {ex.Message}", LogItem.BeltadorEvents.GenericLoggedError, ex.Message, ex.StackTrace, LogLevel.Info)

        Try
            Dim msg As New BeltadorMessaging.MessageDisplay($"Global Unhandled Thread Exception: {ex.Message}", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
        Catch ee As Exception

        End Try
    End Sub

    Public Sub RunFirstPassUpdateTimer()
        ' Disposes any earlier timer, so a second call does not leave two timers firing.
        If FirstPassUpdateTimer IsNot Nothing Then
            FirstPassUpdateTimer.Stop()
            FirstPassUpdateTimer.Dispose()
        End If
        ' Restarting the timer restarts the first-pass count.
        FirstPassCount = 0
        FirstPassUpdateTimer = New Timers.Timer
        ' The first update runs right away on the calling thread. Later ones come from the
        ' timer's Elapsed every FirstPassInterval (1000 ms). With no SynchronizingObject set,
        ' Elapsed fires on thread-pool threads.
        ForceUpdateToolStripMenuItem_Click(Nothing, Nothing)
        AddHandler FirstPassUpdateTimer.Elapsed, AddressOf ForceUpdateToolStripMenuItem_Click
        FirstPassUpdateTimer.Interval = FirstPassInterval
        FirstPassUpdateTimer.Start()
    End Sub


    Private Sub ProcessCommandLineArgs()
        For Each arg As String In My.Application.CommandLineArgs
            ' Get the parameter name
            Dim parts = arg.Split(":"c)
            ' Keys are upper-cased and trimmed, so "/host" and " /HOST" match. Values stay as
            ' typed, except the screen and settings file names, which are upper-cased.
            Dim key As String = parts(0).ToUpper().Trim

            Select Case key
                Case "/NAME" 'Name of the HMI if this is a Continuous Online (CoC) HMI
                    HmiName = parts(1)
                Case "/HOST"
                    host = parts(1)
                    Console.WriteLine("'" & host & "'")
                Case "/PORT"
                    port = parts(1)
                    Console.WriteLine("'" & port & "'")
                Case "/DISPLAY"
                    Try
                        MoveScreenToMonitor(Integer.Parse(parts(1)))
                    Catch ex As Exception

                    End Try
                Case "/SCREEN"
                    ' Sets both the current and the run screen, upper-cased. Example:
                    ' "line2.xml" becomes "LINE2.XML".
                    sScreenFile = parts(1).ToUpper.Trim
                    sRunScreenFile = sScreenFile
                Case "/SERVICESCREEN"
                    sServiceScreenFile = parts(1).ToUpper.Trim
                Case "/SETTINGS"
                    sHMISettingFile = parts(1).ToUpper.Trim
                Case "/USERNAME"
                    SecurityStaticUsername = parts(1)
                Case "/PASSWORD"
                    SecurityStaticPass = parts(1)
                Case "/USEDIFF"
                    ' Only the value "0" turns the diff tag list off; any other value keeps
                    ' the default of True.
                    If parts(1).Equals("0", StringComparison.CurrentCultureIgnoreCase) Then
                        UseDiffTaglist = False
                    Else
                        'our default is in effect. Do nothing
                    End If
                Case "/VERBOSE"
                    ' Only the value "1" turns verbose logging on.
                    If parts(1).Equals("1", StringComparison.CurrentCultureIgnoreCase) Then
                        UseVerboseLog = True
                    Else
                        'our default is in effect. Do nothing
                    End If

            End Select
        Next

        'Set default values if none were provided in the command line
        If host = "" Then host = "localhost"
        ' After this point host and port are never empty. TagHandler and the remote
        ' SecurityManager always get either the defaults or the given values.
        If port = "" Then port = "19336"

    End Sub

    Private Sub SetupMainScreen()

        'Adjust look of display panel
        doMainScreen.GetDisplayPanel().BackColor = Control.DefaultBackColor

        'Remove unwanted items from context menu
        doMainScreen.mnuContext.Items.Remove(doMainScreen.CopyToolStripMenuItem)
        doMainScreen.mnuContext.Items.Remove(doMainScreen.DeleteToolStripMenuItem)
        doMainScreen.mnuContext.Items.Remove(doMainScreen.CutStripMenuItem)
        doMainScreen.mnuContext.Items.Remove(doMainScreen.WidthToolStripMenuItem)
        doMainScreen.mnuContext.Items.Remove(doMainScreen.HeightToolStripMenuItem)
        doMainScreen.mnuContext.Items.Remove(doMainScreen.BorderStyleToolStripMenuItem)
        doMainScreen.mnuContext.Items.Remove(doMainScreen.DepthToolStripMenuItem)
        doMainScreen.ColorToolStripMenuItem.DropDownItems.Remove(doMainScreen.TakeParentColorsToolStripMenuItem)
        doMainScreen.mnuContext.Items.Remove(doMainScreen.ToolStripSeparator1)
        doMainScreen.mnuContext.Items.Remove(doMainScreen.ToolStripSeparator2)
    End Sub

    ''' <summary>
    ''' ScreenNumber is 1-based, as given by /DISPLAY.
    ''' </summary>
    Private Sub MoveScreenToMonitor(ScreenNumber As Integer)
        ' Get the screen
        Try
            ' Exit fullscreen (so borders and titlebar don't knock things off)
            Me.WindowState = FormWindowState.Normal
            Me.FormBorderStyle = FormBorderStyle.Sizable

            'Screen number is 1-based
            ScreenNumber -= 1

            ' An index outside AllScreens throws, and the catch just maximizes on the current
            ' screen. Example: /DISPLAY:3 on a two-monitor station gives index 2 and falls
            ' back.
            Dim targetScreen As Screen = Screen.AllScreens(ScreenNumber)
            ' Move the form to (1, 1) from the top left corner of the screen's bounds
            Me.Location = targetScreen.Bounds.Location + New Point(1, 1)
            ' To change the size of the form, change the Size property
            Me.Size = New Size(targetScreen.Bounds.Width, targetScreen.Bounds.Height)
            ' Maximize it and make it full screen
            Me.WindowState = FormWindowState.Maximized
            ' The border is removed after maximizing so the form covers the whole target
            ' screen, including the title bar area.
            Me.FormBorderStyle = FormBorderStyle.None
        Catch ex As Exception
            ' Something went wrong... just maximize in current screen
            Me.WindowState = FormWindowState.Maximized
        End Try
    End Sub

    Private Async Sub EditModeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditModeToolStripMenuItem.Click

        Dim caller As DataSet

        caller = Await ControlHandler.GenerateScreenDataSet

        If Me.InvokeRequired Then
            ' Waiting for the toggle code to run before re-rendering.
            Me.Invoke(Sub()
                          ToggleEdit(Not ControlHandler.EditMode, caller)
                      End Sub)
            Return
        End If
        ToggleEdit(Not ControlHandler.EditMode, caller)
    End Sub

    Public Sub ToggleEdit()
        ' Passes no dataset, unlike the menu path, which generates one first.
        ToggleEdit(Not ControlHandler.EditMode, Nothing)
    End Sub

End Class
