' Handles the main form's switch between run and edit mode, saving the current screen, loading a
' screen from its file, and shutting down. When edit mode is left, the screen as now built by
' ControlHandler.GenerateScreenDataSet is compared table by table with the screen file, and the
' user is offered a save if anything differs. Saving writes the screen and an HMISettings table
' through ControlHandler.SaveToFileStream, then leaves edit mode with the dataset it just built.
' Loading covers the display with a topmost "Loading Screen..." form and moves the display
' off-screen with layout suspended. It then applies the screen XML and HMI settings and puts the
' display back. Background tasks close the loading form on timers, take a delayed screenshot and
' fetch plugin menu items from a web service, sharing the loadpanel field, its lock and the
' _isLoadingScreen flag with the load path.
Imports System.Data.SqlClient
Imports System.Deployment.Application
Imports System.IO.Compression
Imports System.Web.Script.Serialization
Imports System.Xml
Imports AlveZa
Imports TorveTro
Imports SeldaVex.My.Resources
Imports BeltadorMessaging
Imports JumpListHelpers
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json
Imports Oracle.ManagedDataAccess.Client
Imports Environment = System.Environment
Imports FileMode = System.IO.FileMode
Imports FileStream = System.IO.FileStream
Imports MessageBoxButtons = System.Windows.Forms.MessageBoxButtons
Imports MessageBoxIcon = System.Windows.Forms.MessageBoxIcon
Imports TimeSpan = System.TimeSpan

Partial Public Class frmMainScreen
    Inherits JumpListMainFormBase

#Region "Variables"
    'Handlers

    'Screen / Layout

    Private Sub CloseHMIFromTaskBar(sender As Object, e As EventArgs) Handles Me.Closing
        ' The shutdown flag is raised before any other step, so the edit-mode switch below runs
        ' ToggleEdit's shutdown branch.
        _ExitCalled = True
        ' Dims the form to half opacity while the shutdown steps below run.
        Me.Opacity = 0.5

        ' Leaving edit mode here runs the unsaved-change check, so a changed screen can still be
        ' saved before the process ends.
        ToggleEdit(False)
        ' The refresh timer is stopped before connections and forms are torn down, so no tick runs
        ' against them.
        SeldaVex.ControlHandler.GetInstance.RefreshTimer.Enabled = False
        DSEConnectionHandler.Kill()

        FormHandler.getInstance().Close()

        ' Lets pending window messages, such as those from the forms just closed, be processed
        ' before the process is ended.
        Application.DoEvents()
        Try
            ' Environment.Exit ends the process with exit code 1 and does not return.
            ' Application.Exit is reached only if that call throws.
            Environment.Exit(1)
        Catch ex As Exception
            Application.Exit()
        End Try

    End Sub

#End Region

#Region "Toggle Edit Mode"
    ''' <summary>
    ''' Toggles the screen between Run and Edit Mode
    ''' </summary>
    Public Sub ToggleEdit(b As Boolean, Optional _currentscreenset As DataSet = Nothing)
        ' Outside shutdown, the change check and the mode switch run inside a Try that logs any
        ' failure. During shutdown only the change check runs, and EditMode is not set here.
        If Not ExitCalled Then
            Try
                ' The change check runs only when going from edit mode to run mode. For example,
                ' EditMode True with b False checks, while EditMode False with b False does not.
                If ControlHandler.EditMode AndAlso Not b Then
                    ' SaveScreen passes the dataset it has just saved, so no second one is built.
                    ' With Nothing, HasScreenChanged builds one and blocks on it.
                    HasScreenChanged(_currentscreenset)
                End If

                ' Grid drawing is turned off whichever mode is chosen.
                ControlHandler.DrawGrid = False
                ControlHandler.EditMode = b

            Catch ex As Exception
                Log.GetInstance.AddLogItem($"Toggle Edit Exception Thrown: {ex.Message}", LogItem.BeltadorEvents.GenericLoggedError,
                                           ex.Message,
                                           ex.StackTrace,
                                           LogLevel.Info)
            End Try
        Else
            If ControlHandler.EditMode AndAlso Not b Then
                HasScreenChanged()
            End If
        End If

        ' The menu items follow EditMode as it stands after the Try, so a failure before the mode
        ' was set leaves them showing the old mode.
        FormEditorToolStripMenuItem.Enabled = ControlHandler.EditMode
        EditModeToolStripMenuItem.Checked = ControlHandler.EditMode
    End Sub

    ''' <summary>
    ''' Toggles the screen between Run and Edit Mode
    ''' </summary>
    Public Async Sub ToggleEdit_Async(b As Boolean, Optional _currentscreenset As DataSet = Nothing)
        ' Follows the same branches as ToggleEdit. As an Async Sub it cannot be awaited, so a
        ' caller carries on at the first Await while the rest runs later on the UI context.
        If Not ExitCalled Then
            Try
                If ControlHandler.EditMode AndAlso Not b Then
                    ' The dataset is awaited here, so the check finishes before EditMode is set and
                    ' its exceptions reach the Catch below.
                    If _currentscreenset Is Nothing Then
                        _currentscreenset = Await ControlHandler.GenerateScreenDataSet()
                    End If
                    HasScreenChanged(_currentscreenset)
                End If

                ControlHandler.DrawGrid = False
                ControlHandler.EditMode = b

            Catch ex As Exception
                Log.GetInstance.AddLogItem($"Toggle Edit Exception Thrown: {ex.Message}", LogItem.BeltadorEvents.GenericLoggedError,
                                           ex.Message,
                                           ex.StackTrace,
                                           LogLevel.Info)
            End Try
        Else
            If ControlHandler.EditMode AndAlso Not b Then
                ' Started without being awaited, so the menu update below can run before this
                ' check has finished.
                HasScreenChanged_Async()
            End If
        End If

        ' this needs to be done on the UI thread
        FormEditorToolStripMenuItem.Enabled = ControlHandler.EditMode
        EditModeToolStripMenuItem.Checked = ControlHandler.EditMode

    End Sub
#End Region

    ''' <summary>
    ''' Decides whether the screen in the editor differs from the saved file and, if it does, asks
    ''' whether to save. A table that exists in the current set but not in the file counts as a
    ''' change. Tables that exist only in the file are not looked at.
    ''' </summary>
    Private Sub HasScreenChanged(Optional _CurrentScreenSet As DataSet = Nothing)
        Dim LoadedScreenSet As New DataSet
        Dim CurrentScreenSet As DataSet = Nothing
        Dim hasChanged As Boolean
        If _CurrentScreenSet Is Nothing Then
            ' With no dataset passed in, the generation task's Result is read, which blocks until
            ' the dataset is built.
            CurrentScreenSet = ControlHandler.GenerateScreenDataSet().Result
        Else
            CurrentScreenSet = _CurrentScreenSet
        End If

        Dim f = FileHandler.GetFile(CurrentScreen)

        ' If FileHandler has no file for this screen, there is nothing to compare with, so the
        ' save path runs at once without a prompt.
        If f Is Nothing Then
            SaveScreenToolStripMenuItem_Click(Nothing, Nothing)
            Exit Sub
        End If


        ' The loaded set is given the current set's schema before reading, so both sides are read
        ' into the same tables and column types.
        LoadedScreenSet.ReadXmlSchema(New IO.StringReader(CurrentScreenSet.GetXmlSchema))
        Try
            ' The file is read from the active file path joined with the screen name, not from the
            ' file object that GetFile returned.
            LoadedScreenSet.ReadXml(IO.Path.Combine(FileHandler.ACTIVE_FILE_PATH, CurrentScreen))
        Catch ex As Exception
            ' A read failure is reported to FileHandler, and the comparison still runs on whatever
            ' the loaded set holds.
            FileHandler.getInstance.FileFailure(CurrentScreen, ex.Message)
        End Try

        hasChanged = False

        ' Stops at the first table that differs or is missing. For example, if the current set has
        ' tables A and B, the file has only A, and A matches, then B ends the loop with hasChanged
        ' True.
        For Each basetable As DataTable In CurrentScreenSet.Tables
            If LoadedScreenSet.Tables.Contains(basetable.TableName) Then
                ' Each table found in both sets overwrites hasChanged, so the result is the
                ' verdict of the last table compared.
                hasChanged = [Global].Functions.DataTableAreDiff(LoadedScreenSet.Tables(basetable.TableName), basetable)
                If hasChanged Then Exit For
            Else
                hasChanged = True
                Exit For
            End If
        Next

        If hasChanged Then
            ' The prompt is shown through the form instance's Invoke, so it runs on the UI thread.
            ' Reading ShowPrompt's Result waits there for the answer. Yes saves through the menu
            ' handler; No leaves the file as it is.
            getInstance().Invoke(Sub()
                                     Dim response As DialogResult = (New PromptForm With {.StartPosition = FormStartPosition.CenterParent}).ShowPrompt($"The Current Screen: {CurrentScreen} has been changed, would you like to save it now?", "Screen Changed", PromptForm.PromptType.Yes_No, PromptForm.PromptThemes.Info).Result
                                     If response = DialogResult.Yes Then
                                         SaveScreenToolStripMenuItem_Click(Nothing, Nothing)
                                     End If
                                 End Sub)
        End If

    End Sub

    ''' <summary>
    ''' Makes the same comparison and prompt as HasScreenChanged, but awaits the dataset instead of
    ''' blocking on it. As an Async Sub, its callers cannot wait for it or catch its exceptions.
    ''' </summary>
    Private Async Sub HasScreenChanged_Async(Optional _CurrentScreenSet As DataSet = Nothing)
        Dim LoadedScreenSet As New DataSet
        Dim CurrentScreenSet As DataSet = Nothing
        Dim hasChanged As Boolean
        If _CurrentScreenSet Is Nothing Then
            ' Awaiting here keeps the UI thread free while the dataset is built. The lines after
            ' it resume on the UI context.
            CurrentScreenSet = Await ControlHandler.GenerateScreenDataSet()
        Else
            CurrentScreenSet = _CurrentScreenSet
        End If
        Dim f = FileHandler.GetFile(CurrentScreen)

        If f Is Nothing Then
            SaveScreenToolStripMenuItem_Click(Nothing, Nothing)
            Exit Sub
        End If

        LoadedScreenSet.ReadXmlSchema(New IO.StringReader(CurrentScreenSet.GetXmlSchema))
        Try
            LoadedScreenSet.ReadXml(IO.Path.Combine(FileHandler.ACTIVE_FILE_PATH, CurrentScreen))
        Catch ex As Exception
            FileHandler.getInstance.FileFailure(CurrentScreen, ex.Message)
        End Try

        hasChanged = False

        ' Follows the same rule as the synchronous version: the first missing or differing table
        ' ends the loop.
        For Each basetable As DataTable In CurrentScreenSet.Tables
            If LoadedScreenSet.Tables.Contains(basetable.TableName) Then
                hasChanged = [Global].Functions.DataTableAreDiff(LoadedScreenSet.Tables(basetable.TableName), basetable)
                If hasChanged Then Exit For
            Else
                hasChanged = True
                Exit For
            End If
        Next

        If hasChanged Then
            ' Uses this form's own Invoke, where the synchronous version goes through
            ' getInstance().
            Invoke(Sub()
                       Dim response As DialogResult = (New PromptForm With {.StartPosition = FormStartPosition.CenterParent}).ShowPrompt($"The Current Screen: {CurrentScreen} has been changed, would you like to save it now?", "Screen Changed", PromptForm.PromptType.Yes_No, PromptForm.PromptThemes.Info).Result
                       If response = DialogResult.Yes Then
                           SaveScreenToolStripMenuItem_Click(Nothing, Nothing)
                       End If
                   End Sub)
        End If

    End Sub

    ''' <summary>
    ''' Compares two rows column by column as upper-cased strings, so "abc" equals "ABC" and a
    ''' numeric 1 equals the string "1". Columns are taken from a's table, so columns that only b
    ''' has are ignored. A column that b lacks throws, and the Catch turns that into False.
    ''' </summary>
    Private Function AreDataRowsEqual(a As DataRow, b As DataRow) As Boolean
        Dim ReturnVal As Boolean = True
        Try
            For Each dc As DataColumn In a.Table.Columns
                'Check to see if values in DRs don't equal.
                If CStr(a(dc.ColumnName).ToString().ToUpper()) <> CStr(b(dc.ColumnName).ToString().ToUpper()) Then
                    ReturnVal = False
                    Exit For
                End If
            Next
        Catch ex As Exception
            Return False
        End Try

        Return ReturnVal
    End Function

    ''' <summary>
    ''' Exposes the form's protected DefWndProc, so code outside the form can hand a message to
    ''' default window processing.
    ''' </summary>
    Public Sub ProcessDefWndProc(ByRef msg As Message)
        DefWndProc(msg)
    End Sub

    Private Sub frmMainScreen_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The display is kept at the form's full size. The step is skipped until the display
        ' exists.
        If doMainScreen IsNot Nothing Then
            doMainScreen.Width = Me.Width
            doMainScreen.Height = Me.Height
        End If
    End Sub

    Private Sub ExitHMIToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitHMIToolStripMenuItem.Click
        ' The analytics event is recorded before closing starts.
        DataservAnalytics.Analytics.Instance.Form("Exit HMI (Menu)")
        CloseHMI()
    End Sub

    Private Sub CloseHMI()
        ' Close raises the form's Closing event, so CloseHMIFromTaskBar carries out the actual
        ' shutdown.
        Me.Close()
    End Sub

    ''' <summary>
    ''' As an Async Sub, this returns to its callers, including HasScreenChanged's Yes branch,
    ''' before the save has finished.
    ''' </summary>
    Private Async Sub SaveScreenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveScreenToolStripMenuItem.Click
        Await SaveScreen()
    End Sub

    ''' <summary>
    ''' The version of each screen file as read, by screen name. Nothing records versions, so the
    ''' screen name stands for the version when a screen is saved.
    ''' </summary>
    Private _CurrentXMLData As Dictionary(Of String, Task(Of Decimal)) = Nothing

    ''' <summary>
    ''' Saves the HMI settings this screen runs with to the HMI settings file, as the settings window's
    ''' Apply does.
    ''' </summary>
    Private Sub SaveAdvancedScreenSpecificSettings()
        ' LoadScreenFromFile reads this settings file in preference to the HMISettings table
        ' stored inside a screen.
        Dim dsHmiSettings As New DataSet()
        dsHmiSettings.Tables.Add(GenerateHMISettingTable())
        FileHandler.getInstance.WriteFile(sHMISettingFile, dsHmiSettings.GetXml())
    End Sub

    ''' <summary>
    ''' Saves the current screen with its HMI settings, then acts on the dialog result that
    ''' SaveToFileStream returns.
    ''' </summary>
    Private Async Function SaveScreen() As Task
        Dim _currentxmlversion = ""
        If _CurrentXMLData IsNot Nothing AndAlso _CurrentXMLData.ContainsKey(CurrentScreen) Then
            ' A recorded version is formatted with two decimals, so 3 becomes "3.00". Reading
            ' Result blocks if that task has not finished.
            _currentxmlversion = _CurrentXMLData(CurrentScreen).Result.ToString("f2")
        Else
            _currentxmlversion = CurrentScreen
        End If

        Dim sr As New AlveZa.ScreenResource(CurrentScreen)

        'Localize screen title if possible
        Dim sTitle As String = sr.GetString("Screen_Title")
        ' An empty run-mode tag is filled from the PlantModeTag setting before the settings table
        ' is built, so the saved RunModeTag takes that setting's value.
        If sRunModeTag = "" Then
            sRunModeTag = My.Settings.PlantModeTag
        End If

        Dim screens As DataSet = Await ControlHandler.GenerateScreenDataSet

        Dim hmiSettings = GenerateHMISettingTable()
        hmiSettings.TableName = "HMISettings"

        ' The screen dataset, the settings table and the version string are all passed to one save
        ' call, which decides the outcome that is returned.
        Dim response = Await ControlHandler.SaveToFileStream(CurrentScreen, screens, hmiSettings, "", _currentxmlversion)

        ' OK writes the separate settings file too and leaves edit mode. No leaves edit mode
        ' without writing it. Cancel stays in edit mode. Any other result does nothing.
        If Not response = DialogResult.OK Then
            Select Case response
                Case DialogResult.Cancel
                    Return
                Case DialogResult.No
                    ' Passing the dataset that was just built spares ToggleEdit's change check
                    ' from building another.
                    Me.ToggleEdit(False, screens)
            End Select
        Else
            SaveAdvancedScreenSpecificSettings()
            Me.ToggleEdit(False, screens)
        End If


    End Function

    ''' <summary>
    ''' Builds a one-row table of the current HMI settings from the handlers' live values. It is
    ''' used both for the settings file and for the settings stored with a screen.
    ''' </summary>
    Public Function GenerateHMISettingTable() As DataTable
        Dim dt As New DataTable("HMISettings")
        ' Columns added by name only are String columns, so every value below is stored as text.
        dt.Columns.Add("GridSize")
        dt.Columns.Add("ResetStepNumber")
        dt.Columns.Add("InServiceModeTag")
        dt.Columns.Add("RunModeTag")
        dt.Columns.Add("AutoModeValue")
        dt.Columns.Add("ManualModeValue")
        dt.Columns.Add("ServiceModeValue")
        dt.Columns.Add("SecurityLoginTimeOut")
        dt.Columns.Add("StatusTakeColors")
        dt.Columns.Add("InactiveBackgroundColor")
        dt.Columns.Add("InactiveForegroundColor")
        dt.Columns.Add("ActiveBackgroundColor")
        dt.Columns.Add("ActiveForegroundColor")
        dt.Columns.Add("DoneBackgroundColor")
        dt.Columns.Add("DoneForegroundColor")
        dt.Columns.Add("ErrorBackgroundColor")
        dt.Columns.Add("ErrorForegroundColor")
        dt.Columns.Add("font_family")
        dt.Columns.Add("font_style")
        dt.Columns.Add("font_size")
        dt.Columns.Add("Scanner_DisableWaitTimeSeconds")

        Dim HMISet_R As DataRow = dt.NewRow
        HMISet_R("GridSize") = ControlHandler.getInstance.GridSize
        HMISet_R("InServiceModeTag") = InServiceModeTag
        HMISet_R("RunModeTag") = sRunModeTag
        ' Mode value lists are joined with commas, so values 1 and 3 are stored as "1,3".
        HMISet_R("AutoModeValue") = String.Join(",", AutoModeValues)
        HMISet_R("ManualModeValue") = ManualModeValue
        HMISet_R("ServiceModeValue") = String.Join(",", ServiceModeValues)

        HMISet_R("ResetStepNumber") = TagHandler.ResetStepNumber

        ' Colours are stored as ARGB integers, so opaque white is stored as -1.
        HMISet_R("InactiveBackgroundColor") = TagHandler.InactiveBackgroundColor.ToArgb
        HMISet_R("InactiveForegroundColor") = TagHandler.InactiveForegroundColor.ToArgb

        HMISet_R("ActiveBackgroundColor") = TagHandler.ActiveBackgroundColor.ToArgb
        HMISet_R("ActiveForegroundColor") = TagHandler.ActiveForegroundColor.ToArgb

        HMISet_R("DoneBackgroundColor") = TagHandler.DoneBackgroundColor.ToArgb
        HMISet_R("DoneForegroundColor") = TagHandler.DoneForegroundColor.ToArgb

        HMISet_R("ErrorBackgroundColor") = TagHandler.ErrorBackgroundColor.ToArgb
        HMISet_R("ErrorForegroundColor") = TagHandler.ErrorForegroundColor.ToArgb

        HMISet_R("SecurityLoginTimeOut") = SecurityManager.LogoutTime

        ' Always written as 0. No live value is read for this column.
        HMISet_R("StatusTakeColors") = 0

        HMISet_R("font_family") = ManualOperationHandler.getInstance().ManopFont_Family
        HMISet_R("font_style") = ManualOperationHandler.getInstance().ManopFont_Style
        HMISet_R("font_size") = ManualOperationHandler.getInstance().ManopFont_Size

        HMISet_R("Scanner_DisableWaitTimeSeconds") = ControlHandler.getInstance.Scanner_DisableWaitTime

        ' The table always holds exactly this one row.
        dt.Rows.Add(HMISet_R)

        Return dt
    End Function


    ''' <summary>
    ''' Loads a screen file into the display while a loading form hides the work. Every exit path
    ''' inside the main Try passes through a Finally that restores the display and schedules the
    ''' loading form's close.
    ''' </summary>
    Private Sub LoadScreenFromFile(screenpath As String)
        Try
            ' Checkpoint times against startStopWatch are logged throughout. Each log call has its
            ' own empty Catch, so a logging failure never stops the load.
            Log.GetInstance.AddLogItem($"Stopwatch Time - New time to screen '{CurrentScreen}' start load. {startStopWatch.ElapsedMilliseconds}ms.",
                                          LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
        Catch ex As Exception

        End Try

        ' The flag is raised only after the loading form is shown and the display is moved, so a
        ' call that arrives before that point is not turned away.
        If _isLoadingScreen Then Return

        Dim _currentscreenlocation As Point
        Dim displayMoved As Boolean = False

        Try

            ' A loading form is built only when none exists. A form left from an earlier load is
            ' reused as it is.
            If loadpanel Is Nothing Then
                loadpanel = New Form
                loadpanel.TopMost = True
                ' The form is placed exactly over the display, using the display's position on
                ' screen.
                loadpanel.Location = doMainScreen.PointToScreen(Point.Empty)
                loadpanel.Size = doMainScreen.Size
                loadpanel.StartPosition = FormStartPosition.Manual

                Dim loadpanel_image As Bitmap = Nothing

                loadpanel_image = New Bitmap(loadpanel.Bounds.Width, loadpanel.Bounds.Height)
                Using g As Graphics = Graphics.FromImage(loadpanel_image)
                    ' The font size is one sixteenth of the form's width. For example, a width of
                    ' 1600 gives a size of 100.
                    Using loadpanel_font As New System.Drawing.Font("Arial", Single.Parse(loadpanel.DesktopBounds.Width / 16), FontStyle.Bold), loadpanel_format As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}

                    g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                    g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias

                    Dim r = loadpanel_image.GetBounds(GraphicsUnit.Display)
                    Dim shadowBounds = loadpanel_image.GetBounds(GraphicsUnit.Display)
                    ' The shadow copy is offset 5 pixels right and down and drawn first, so the
                    ' blue text sits on top of it.
                    shadowBounds.Location = r.Location + New Point(5, 5)

                    g.DrawString("Loading Screen...", loadpanel_font, Brushes.DarkSlateGray, shadowBounds, loadpanel_format)
                    g.DrawString("Loading Screen...", loadpanel_font, Brushes.CornflowerBlue, r, loadpanel_format)
                    End Using
                End Using

                loadpanel.BackgroundImage = loadpanel_image
                ' The bitmap is disposed together with the form that shows it as a background.
                AddHandler loadpanel.Disposed, Sub() loadpanel_image.Dispose()
                loadpanel.FormBorderStyle = FormBorderStyle.None
                loadpanel.ShowInTaskbar = False

                loadpanel.Show()

                ' Cancelling the previous source affects only a close task that has not started
                ' yet. A running delegate does not check the token.
                If ScreenLoadCancelTokenSource Is Nothing Then
                    ScreenLoadCancelTokenSource = New Threading.CancellationTokenSource
                Else
                    ScreenLoadCancelTokenSource.Cancel()
                    ScreenLoadCancelTokenSource = New Threading.CancellationTokenSource
                End If

                Dim ScreenLoadCancelToken = ScreenLoadCancelTokenSource.Token
                Task.Run(
                    Sub()
                        ' Closes the loading form after ten seconds in any case, even if the load
                        ' never reaches its own close step.
                        Threading.Thread.Sleep(10000)
                        ' This lock is shared with the close task scheduled in Finally, so only
                        ' one task closes and clears the form at a time.
                        SyncLock loadpanelLock

                            Try
                                If loadpanel IsNot Nothing AndAlso loadpanel.IsHandleCreated Then
                                    ' Close must run on the form's own thread. The inner null
                                    ' check is repeated because the field may have been cleared in
                                    ' the meantime.
                                    loadpanel.Invoke(Sub()
                                                         If loadpanel IsNot Nothing Then
                                                             loadpanel.Close()
                                                             loadpanel.Visible = False


                                                             Try
                                                                 Log.GetInstance.AddLogItem($"Stopwatch Time - New time to screen '{CurrentScreen}' load panel close. {startStopWatch.ElapsedMilliseconds}ms.",
                                                                                 LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
                                                             Catch ex As Exception

                                                             End Try
                                                         End If
                                                     End Sub)
                                    ' Clearing the field makes the next load build a fresh loading
                                    ' form.
                                    loadpanel = Nothing
                                End If
                            Catch ex As Exception
                            End Try

                        End SyncLock
                    End Sub, ScreenLoadCancelToken)

            End If

            Try
                Log.GetInstance.AddLogItem($"Stopwatch Time - New time to screen '{CurrentScreen}' post loadpanel creation. {startStopWatch.ElapsedMilliseconds}ms.",
                                                LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
            Catch ex As Exception

            End Try

            _currentscreenlocation = doMainScreen.Location

            ' Moves the display off-screen while controls are built. displayMoved tells Finally to
            ' move it back if the load ends early.
            doMainScreen.Location = New Point(10000, 10000)
            displayMoved = True

            ' Layout is suspended on the form, the display and its panel. Both the success path
            ' and Finally resume all three.
            SuspendLayout()

            doMainScreen.SuspendLayout()
            doMainScreen.DisplayPanel.SuspendLayout()

            _isLoadingScreen = True

            Try
                Log.GetInstance.AddLogItem($"Stopwatch Time - New time to screen '{CurrentScreen}' before process screen file. {startStopWatch.ElapsedMilliseconds}ms.",
                                                LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
            Catch ex As Exception

            End Try


            Dim screendata As New DataSet
            Dim SScreen As AlveZa.BeltaDorFile = FileHandler.GetFile(screenpath)

            ' With no file, the screen is marked as not loaded. Exit Sub still runs Finally, which
            ' puts the display back.
            If SScreen Is Nothing Then
                bScreenLoaded = False
                Exit Sub
            Else
                Try
                    ' Parsed from the file's bytes in memory, whereas HasScreenChanged reads the
                    ' file from disk.
                    screendata.ReadXml(New IO.MemoryStream(SScreen.FileBytes))
                Catch ex As Exception
                    ' A parse failure is reported, and bScreenLoaded keeps its previous value.
                    FileHandler.getInstance.FileFailure(screenpath, ex.Message)
                    Exit Sub
                End Try
            End If

            Try
                Log.GetInstance.AddLogItem($"Stopwatch Time - New time to screen '{CurrentScreen}' post screenset read. {startStopWatch.ElapsedMilliseconds}ms.",
                                                LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
            Catch ex As Exception

            End Try


            Dim ExitSub As Boolean = False
            ' A file with no tables, or an empty first table, is treated as loaded with nothing to
            ' apply, and the current controls stay as they are.
            If screendata.Tables.Count < 1 Then
                ExitSub = True
            ElseIf screendata.Tables(0).Rows.Count < 1 Then
                ExitSub = True
            End If

            If ExitSub Then
                bScreenLoaded = True
                Exit Sub
            End If

            ' The grid size is reset to 1 before the screen is applied.
            ControlHandler.GridSize = 1

            Try
                Log.GetInstance.AddLogItem($"Stopwatch Time - New time to screen '{CurrentScreen}' before LoadScreenFromDataSet Call. {startStopWatch.ElapsedMilliseconds}ms.",
                                                LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
            Catch ex As Exception

            End Try

            ControlHandler.LoadScreenFromDataSet(screendata, True, False, False)

            Try
                Log.GetInstance.AddLogItem($"Stopwatch Time - New time to screen '{CurrentScreen}' post LoadScreenFromDataSet Call. {startStopWatch.ElapsedMilliseconds}ms.",
                                                LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
            Catch ex As Exception

            End Try

            ' The separate settings file wins over the screen's own table, which is used only when
            ' that file is absent. If the file exists but fails to parse, the load ends without
            ' applying either.
            Dim SSettings As AlveZa.BeltaDorFile = FileHandler.GetFile(sHMISettingFile)

            If SSettings IsNot Nothing Then
                Dim settingsds As New DataSet
                Try
                    settingsds.ReadXml(New System.IO.MemoryStream(SSettings.FileBytes))
                Catch ex As Exception
                    FileHandler.getInstance.FileFailure(sHMISettingFile, ex.Message)
                    Exit Sub
                End Try

                ' If the file has no HMISettings table, the collection returns Nothing, and that
                ' is what is passed on.
                LoadHMISettings(settingsds.Tables("HMISettings"))

            ElseIf screendata.Tables.Contains("HMISettings") Then
                LoadHMISettings(screendata.Tables("HMISettings"))
            End If


            ' need to force a regrab of the scaling information now that the screen is loaded.
            ' need to recalculate the drawing scale from the new screen properties
            ' need to turn off and on edit mode to refresh controls from server
            ' need to screencapture screen back to default view

            Dim editing As Boolean = ControlHandler.EditMode
            ControlHandler.EditMode = False
            ControlHandler.EditMode = editing

            ' The flag is cleared on success here. Finally clears it only when the load ended
            ' early.
            _isLoadingScreen = False

            bScreenLoaded = True

            ControlHandler.CachedDataSet.Clear()

            doMainScreen.DisplayPanel.ResumeLayout()
            doMainScreen.ResumeLayout()
            ResumeLayout()


            Try
                Log.GetInstance.AddLogItem($"Stopwatch Time - New time to screen '{CurrentScreen}' before post load Application.DoEvents(). {startStopWatch.ElapsedMilliseconds}ms.",
                                                LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
            Catch ex As Exception

            End Try

            ' Lets the resumed layout be processed while the display is still off-screen, before
            ' it is moved back.
            Application.DoEvents()

            Try
                Log.GetInstance.AddLogItem($"Stopwatch Time - New time to screen '{CurrentScreen}' after post load ApplicationDoEvents(). {startStopWatch.ElapsedMilliseconds}ms.",
                                                LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
            Catch ex As Exception

            End Try

            ' Clearing displayMoved after the move back stops Finally from restoring again.
            doMainScreen.Location = _currentscreenlocation
            displayMoved = False

            ' The screen file is recorded only when the load runs to the end.
            sScreenFile = screenpath
        Catch ex As Exception
            Log.GetInstance.AddLogItem($"Load Screen Exception Thrown: {ex.Message}", LogItem.BeltadorEvents.GenericLoggedError,
                                       ex.Message,
                                       ex.StackTrace,
                                       LogLevel.Info)
        Finally
            ' Finally always replaces the token source. It then schedules a one-second task that
            ' refreshes the status bar and closes the loading form under the shared lock.
            If ScreenLoadCancelTokenSource Is Nothing Then
                ScreenLoadCancelTokenSource = New Threading.CancellationTokenSource
            Else
                ScreenLoadCancelTokenSource.Cancel()
                ScreenLoadCancelTokenSource = New Threading.CancellationTokenSource
            End If

            Dim ScreenLoadCancelToken = ScreenLoadCancelTokenSource.Token

            Task.Run(
                    Sub()
                        Threading.Thread.Sleep(1000)

                        SyncLock loadpanelLock

                            Try
                                CheckHMIStatusBar(True)

                                If loadpanel IsNot Nothing AndAlso loadpanel.IsHandleCreated Then
                                    loadpanel.Invoke(Sub()
                                                         If loadpanel IsNot Nothing Then
                                                             loadpanel.Close()
                                                             loadpanel.Visible = False

                                                             Try
                                                                 Log.GetInstance.AddLogItem($"Stopwatch Time - New time to screen '{CurrentScreen}' load panel close. {startStopWatch.ElapsedMilliseconds}ms.",
                                                                                 LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
                                                             Catch ex As Exception

                                                             End Try
                                                         End If
                                                     End Sub)
                                    loadpanel = Nothing
                                End If
                            Catch ex As Exception

                            End Try


                        End SyncLock
                    End Sub, ScreenLoadCancelToken)

            ' A load that ended early still puts the display back and resumes layout.
            If displayMoved Then
                ' Handles the early exits (no file, a parse failure, an empty screen or an
                ' exception) by clearing the flag, resuming layout and moving the display back.
                _isLoadingScreen = False
                doMainScreen.DisplayPanel.ResumeLayout()
                doMainScreen.ResumeLayout()
                ResumeLayout()
                doMainScreen.Location = _currentscreenlocation
            End If
        End Try

        Try
            ' Reached only when the Try ends normally or through its Catch. The Exit Sub calls
            ' inside it leave after Finally and skip the screenshot and plugin steps.
            Log.GetInstance.AddLogItem($"Stopwatch Time - New time to screen '{CurrentScreen}' finish load. {startStopWatch.ElapsedMilliseconds}ms.",
                                                LogItem.BeltadorEvents.Checkpoint, LogLevel.Info)
        Catch ex As Exception

        End Try

        ' Starts the delayed screenshot, then waits five seconds before fetching plugin menu
        ' items.
        Task.Run(
            Sub()
                BeginHmiScreenShot()
                Threading.Thread.Sleep(5000)
                AddPluginMenuItems()
            End Sub)
    End Sub

    ''' <summary>
    ''' Waits up to 35 seconds for the exit flag. SpinUntil returns True only if the flag was
    ''' raised, so the screenshot is saved only when no shutdown began in that time.
    ''' </summary>
    Private Sub BeginHmiScreenShot()
        Task.Run(
            Sub()
                Try
                    If Not Threading.SpinWait.SpinUntil(Function() ExitCalled, 35000) Then
                        ForceSaveScreenShotOnScreenChange()
                    End If
                Catch ex As Exception
                End Try
            End Sub)
    End Sub
    ''' <summary>
    ''' The plugin menu is fetched only while it does not yet exist, so after one successful build,
    ''' later loads skip the request.
    ''' </summary>
    Private Sub AddPluginMenuItems()
        If parentMenu Is Nothing Then
            Task.Run(
                Sub()
                    Dim rtData As New DataSet
                    Try
                        ' The schema describes a response envelope whose single Response row
                        ' carries the payload in ObjectData.
                        rtData.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                        ' Reads the response directly from the service's plugin-menu endpoint. An
                        ' empty host or port falls back to a default.
                        rtData.ReadXml("http://" & If(host = "", "localhost", host) & ":" & If(port = "", "19336", port) & "/GetHmiPluginMenuItems")
                        Dim data As String = rtData.Tables("Response").Rows(0)("ObjectData").ToString
                        If data Is Nothing Then Exit Sub
                        ' Plugin names arrive separated by "|", and empty entries are dropped, so
                        ' "A|B||C" gives three items.
                        Dim dataMenus As String() = data.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)

                        If dataMenus Is Nothing OrElse dataMenus.Length = 0 Then Exit Sub

                        ' Menu items are created on the UI thread through Invoke.
                        Invoke(Sub()
                                   ' Another fetch may already have added the menu.
                                   If parentMenu IsNot Nothing Then Return
                                   Dim hasParent As Boolean = False
                                   ' The "Plugins" parent is created under the File menu only when
                                   ' the first item is added.
                                   For Each dm In dataMenus
                                       ' now that you have it, you can create your menu item
                                       Dim mi As New ToolStripMenuItem(dm)
                                       AddHandler mi.Click, Sub()
                                                                ' Each pass of a VB For Each loop has its own dm, so
                                                                ' every handler keeps its own plugin name.
                                                                Dim pluginClicked As String = dm
                                                                If pluginClicked <> "" Then

                                                                    PluginMenuClicked(pluginClicked)

                                                                End If
                                                            End Sub
                                       If Not hasParent Then
                                           parentMenu = New ToolStripMenuItem("Plugins")
                                           FileToolStripMenuItem.DropDownItems.Add(parentMenu)
                                           hasParent = True
                                       End If
                                       parentMenu.DropDownItems.Add(mi)
                                   Next
                               End Sub)
                    Catch ex As Exception

                    End Try
                End Sub)
        End If
    End Sub

    ''' <summary>
    ''' Posts the plugin name and the current screen name to the service's run endpoint on a
    ''' background task. The screen name is read when the task runs, not when the item is clicked.
    ''' </summary>
    Private Sub PluginMenuClicked(pluginName As String)
        Task.Run(
            Sub()
                Try

                    Dim screenName As String = CurrentScreen

                    Dim rTags = TagHandler.Taglist
                    Dim req As String = "http://" & If(host = "", "localhost", host) & ":" & If(port = "", "19336", port) & "/RunHmiPlugin"

                    Dim reqP As New Dictionary(Of String, String)
                    reqP.Add("pluginToRun", pluginName)
                    reqP.Add("screenName", screenName)
                    ' Any exception thrown while building or sending the request is swallowed by
                    ' the Catch below.
                    Dim result = DSESystem.MakeAsyncPostWebRequest(req, reqP)

                Catch ex As Exception
                End Try
            End Sub)
    End Sub
End Class
