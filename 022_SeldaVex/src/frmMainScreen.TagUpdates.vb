' Reacts to each tag update on the main HMI form. It hands a sniffer-test file share path to the
' repository, may open the leak-test coil scan form when a step tag reaches a configured value,
' switches the displayed screen by the run-mode tag, shows or hides the printing and sniffer menus
' from environment tags, and keeps the menu strip styled like the status bar. ProcessTagUpdates
' runs these steps in that order, and the screen and menu steps run only once the window handle
' exists. LoadHMISettings fills the run-mode tag, mode value lists, colors and fonts that these
' handlers read later. Work that touches controls from other threads is marshaled through Invoke
' or BeginInvoke.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.IO
Imports SeldaVex.FileHandler
Imports MeldeNor
Imports MeldeNor.SnifferTests

Partial Public Class frmMainScreen
    Inherits JumpListHelpers.JumpListMainFormBase

    ''' <summary>
    ''' Sets up sniffer test support: the first repository load, the window manager watch and the
    ''' reload handler. The flag is read and set under _SnifferEnabledLock, so while it stays set
    ''' every later call returns at once instead of repeating this setup on each update.
    ''' </summary>
    Private Sub CheckAndStartSnifferTest()
        SyncLock _SnifferEnabledLock
            If _SnifferTestSupportStarted Then Return

            ' The flag is set before the slower work below, so a caller waiting on the lock sees
            ' it and returns.
            _SnifferTestSupportStarted = True

            TagHandler.GetInstance().HandleUpdateSnifferTestValues(Nothing) ' HandleUpdateSnifferTestValues Since subscribed too late

            ' The load runs on a pool thread so the caller, which still holds the lock, is not
            ' held up by it. A failure is shown in a message box rather than lost inside the task.
            Task.Run(Sub()
                         Try
                             SeldaVex.DSEConnectionHandler.getInstance("localhost", 19336).SnifferTestsRepo.Load()
                         Catch ex As Exception
                             Windows.Forms.MessageBox.Show(ex.ToString())
                         End Try
                     End Sub)

            ' Invoke runs the delegate on the form's UI thread, so CurrentDispatcher there is the
            ' UI thread's dispatcher, not the calling thread's.
            getInstance.Invoke(Sub()
                                   SnifferTestWindowManager.Watch(Me.TagHandler.Taglist, SeldaVex.DSEConnectionHandler.getInstance("localhost", 19336).SnifferTestsRepo, System.Windows.Threading.Dispatcher.CurrentDispatcher)
                               End Sub)

            ' Registered inside the once-only block, so the handler is added a single time. Each
            ' reload request starts its own background load of the repository.
            AddHandler SnifferTestWindowManager.ReloadRequestEvent, Sub(o, ea)
                                                                        Call Sub()

                                                                                 Task.Run(Sub()
                                                                                              Try
                                                                                                  SeldaVex.DSEConnectionHandler.getInstance("localhost", 19336).SnifferTestsRepo.Load() ' Reload all data
                                                                                              Catch ex As Exception
                                                                                                  Windows.Forms.MessageBox.Show(ex.ToString()) ' Tell us if something goes wrong
                                                                                              End Try
                                                                                          End Sub)
                                                                             End Sub()
                                                                    End Sub
        End SyncLock
    End Sub

    ' Called for each tag update. The file share and leak-test blocks each swallow or contain
    ' their own errors, so a failure in one still lets the screen, menu and status bar checks
    ' below run.
    Private Sub ProcessTagUpdates()

        Try
            ' The repository's path is set only while it is still Nothing. The first tag value
            ' seen therefore wins, and the Load that follows uses it; later changes to the tag are
            ' not applied here.
            Dim sSnifferTestFilespacePath As String = Nothing
            If TagHandler.GetInstance.Taglist.Tag("TAGGROUP::Beltador Environment Items::TAG::SnifferTestFileSharePath") IsNot Nothing Then
                sSnifferTestFilespacePath = CStr(TagHandler.GetInstance.GetValueForTag("TAGGROUP::Beltador Environment Items::TAG::SnifferTestFileSharePath"))
            End If
            If sSnifferTestFilespacePath IsNot Nothing AndAlso
                    SeldaVex.DSEConnectionHandler.getInstance("localhost", 19336).SnifferTestsRepo.FileSharePath Is Nothing Then
                SeldaVex.DSEConnectionHandler.getInstance("localhost", 19336).SnifferTestsRepo.FileSharePath = sSnifferTestFilespacePath
                SeldaVex.DSEConnectionHandler.getInstance("localhost", 19336).SnifferTestsRepo.Load()
            End If
        Catch ex As Exception

        End Try

        Try
            If (TelraNix.CustomizationHandler.GetInstance().IsEnabled("Galveza_LeakTest")) Then
                ' formLock keeps hasBeenOpen, stepTag and stepValue from being checked and changed
                ' by two threads at once.
                SyncLock formLock ' Galveza Leak Prints
                    Dim cItem As TelraNix.CustomizationItem = TelraNix.CustomizationHandler.GetInstance().GetCustomization("Galveza_LeakTest")
                    ' When CustomData is empty, stepValue keeps whatever value it already had.
                    If Not String.IsNullOrEmpty(cItem.CustomData) Then
                        stepValue = cItem.CustomData.Trim()
                    End If
                    ' Without the stream tag, the Galveza tag and step "8" replace the
                    ' customization values. If the stream mode is "0", Exit Sub leaves
                    ' ProcessTagUpdates entirely, so the screen, menu and status bar checks below
                    ' are skipped for this update.
                    If TagHandler.GetInstance().Taglist.Tag("TAGGROUP::LeakStreams::TAG::DSLeakTest1.STREAM[1]") Is Nothing Then
                        ' Leaving through Exit Sub inside SyncLock still releases formLock.
                        If TagHandler.GetInstance().Taglist.Tag("TAGGROUP::LeakStreams::TAG::Stream   Mode   0maunal   1auto").Value.ToString() = "0" Then
                            Exit Sub
                        End If
                        stepTag = "TAGGROUP::BELTADORTAGS::TAG::Galveza"
                        stepValue = "8"
                    End If

                    ' A step value of "0" or "1" re-arms the form, so it can open again the next
                    ' time the step matches.
                    If TagHandler.GetInstance().Taglist.Tag(stepTag).Value = "0" OrElse TagHandler.GetInstance().Taglist.Tag(stepTag).Value = "1" Then
                        hasBeenOpen = False
                    End If

                    Dim leakStepVal = TagHandler.GetInstance().Taglist.Tag(stepTag).Value
                    ' A value that isn't numeric makes CDec throw, which lands in the empty Catch
                    ' and skips opening the form. Example: tag "8.000" against stepValue "8" fails
                    ' the string test but passes the numeric one, since the difference 0 is below
                    ' 0.01. Or evaluates both sides, so CDec(stepValue) runs even when the strings
                    ' match.
                    Dim leakStepValDec As Decimal = CDec(leakStepVal)
                    If leakStepVal = stepValue Or (System.Math.Abs(leakStepValDec - CDec(stepValue)) < 0.01) Then
                        ' hasBeenOpen keeps the form from being opened again on every update while
                        ' the step stays at the matching value.
                        If Not hasBeenOpen Then
                            ' Me.Invoke blocks until the form is created and shown on the UI
                            ' thread, with formLock still held.
                            Me.Invoke(Sub()
                                          hasBeenOpen = True
                                          GalvezaCustomForm = New Customizations.CoilScanForm()
                                          GalvezaCustomForm.Host = SeldaVex.DSEConnectionHandler.getInstance("localhost", 19336).Host
                                          GalvezaCustomForm.Port = SeldaVex.DSEConnectionHandler.getInstance("localhost", 19336).Port
                                          GalvezaCustomForm.StartPosition = FormStartPosition.CenterScreen
                                          GalvezaCustomForm.BringToFront()
                                          GalvezaCustomForm.Show()
                                      End Sub)
                        End If
                    End If

                End SyncLock
            End If
        Catch ex As Exception
        End Try

        ' Invoke and BeginInvoke cannot marshal before the handle exists, so these checks are
        ' skipped for updates that arrive earlier.
        If Me.IsHandleCreated Then
            ChangeScreenOnTagUpdate()
            ProcessEnvironmentTagChanges()
            CheckSafteyMode()
            Try
                ' The form's back color follows the status bar's background color. It is posted
                ' with BeginInvoke when off the UI thread, and any failure is logged at Info
                ' level.
                CheckHMIStatusBar()
                If Me.InvokeRequired Then ' DE10420 - StackOverflow Detected
                    Me.BeginInvoke(Sub()
                                       Me.BackColor = BeltadorStatusBar1.BackgroundColor
                                   End Sub)
                Else
                    Me.BackColor = BeltadorStatusBar1.BackgroundColor
                End If
            Catch ex As Exception
                AlveZa.Log.GetInstance().AddLogItem("Status Bar Check Issue.", AlveZa.LogItem.BeltadorEvents.Checkpoint, ex.Message, ex.StackTrace, AlveZa.LogLevel.Info)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Copies the status bar's background, foreground and SystemStatusLabel font to the main menu
    ''' strip when any of them differ, or always when forceNeedUpdate is True. When called off the
    ''' UI thread it re-enters itself through a blocking Invoke, so the comparison and the writes
    ''' run on the UI thread.
    ''' </summary>
    Private Sub CheckHMIStatusBar(Optional ByVal forceNeedUpdate As Boolean = False)
        If getInstance.InvokeRequired Then ' DE10420 - StackOverflow Detected
            getInstance.Invoke(Sub()
                                   CheckHMIStatusBar(forceNeedUpdate)
                               End Sub)
        Else
            Dim needsUpdate As Boolean = False
            ' Fonts are compared by name and size only, so a change in style alone does not
            ' trigger an update unless forceNeedUpdate is set.
            If getInstance.MainMenuStrip.BackColor <> getInstance.BeltadorStatusBar1.BackgroundColor OrElse
               getInstance.MainMenuStrip.ForeColor <> getInstance.BeltadorStatusBar1.ForegroundColor OrElse
                Not getInstance.MainMenuStrip.Font.Name = getInstance.BeltadorStatusBar1.DisplayPanel.Controls("SystemStatusLabel").Font.Name OrElse
                Not getInstance.MainMenuStrip.Font.Size = getInstance.BeltadorStatusBar1.DisplayPanel.Controls("SystemStatusLabel").Font.Size Then
                needsUpdate = True
            End If

            If needsUpdate OrElse forceNeedUpdate Then
                getInstance.MainMenuStrip.BackColor = getInstance.BeltadorStatusBar1.BackgroundColor
                getInstance.MainMenuStrip.ForeColor = getInstance.BeltadorStatusBar1.ForegroundColor
                getInstance.MainMenuStrip.Font = getInstance.BeltadorStatusBar1.DisplayPanel.Controls("SystemStatusLabel").Font
                Try
                    ' AutoSize is set on the top items and their direct drop-down items only, one
                    ' level deep. An exception is logged at Info level, and the strip is still
                    ' resized afterwards.
                    For Each menuItem As ToolStripItem In getInstance.MainMenuStrip.Items
                        menuItem.AutoSize = True
                        If TypeOf (menuItem) Is ToolStripMenuItem Then
                            For Each MenuItem2 As ToolStripItem In CType(menuItem, ToolStripMenuItem).DropDownItems
                                MenuItem2.AutoSize = True
                            Next
                        End If
                    Next
                Catch ex As Exception
                    AlveZa.Log.GetInstance().AddLogItem("Status Bar Update Issue.", AlveZa.LogItem.BeltadorEvents.Checkpoint, ex.Message, ex.StackTrace, AlveZa.LogLevel.Info)
                End Try
                getInstance.MainMenuStrip.AutoSize = True
                ' Relayout lets the strip resize to the new font.
                getInstance.MainMenuStrip.PerformLayout()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies the colors and font to a menu item and, by recursion, to every nested menu item.
    ''' Separators at each level get only the colors, not the font.
    ''' </summary>
    Private Sub UpdateToolStripMenuItems(ByVal menuitem As ToolStripMenuItem, ByVal background As Color, ByVal foreground As Color, ByVal font As Font)
        menuitem.BackColor = background
        menuitem.ForeColor = foreground
        menuitem.Font = font
        menuitem.AutoSize = True
        For Each item As ToolStripItem In menuitem.DropDownItems
            If TypeOf item Is ToolStripMenuItem Then
                UpdateToolStripMenuItems(CType(item, ToolStripMenuItem), background, foreground, font)
            End If
            If TypeOf item Is ToolStripSeparator Then
                Dim separator As ToolStripSeparator = CType(item, ToolStripSeparator)
                separator.BackColor = background
                separator.ForeColor = foreground
            End If
        Next
    End Sub

    ''' <summary>
    ''' The text names the mode the user would switch to, and Checked is True only for "Run". For
    ''' example, "Run" gives "To Run Mode" with a check mark. Off the UI thread the call reposts
    ''' itself through BeginInvoke and returns before the change is made.
    ''' </summary>
    Private Sub SetServiceModeText(ByVal mode As String)
        If ServiceModeToolStripMenuItem.GetCurrentParent().InvokeRequired Then
            ServiceModeToolStripMenuItem.GetCurrentParent().BeginInvoke(Sub()
                                                                            SetServiceModeText(mode)
                                                                        End Sub)
        Else
            ServiceModeToolStripMenuItem.Checked = (mode = "Run")
            ServiceModeToolStripMenuItem.Text = $"To {mode} Mode"
        End If
    End Sub

    ''' <summary>
    ''' Compares the run-mode tag value RM with the stored ModeState to choose the screen, and the
    ''' first matching branch wins. Nothing changes while a screen is loading or after the user
    ''' changed screens. Example: ServiceModeValues holds "3", ModeState is 1 and RM is "3"; the
    ''' first branch sets the text to "To Run Mode", sets ModeState to 3 and shows
    ''' sServiceScreenFile.
    ''' </summary>
    Private Sub ChangeScreenOnTagUpdate()
        Dim RM As String = CStr(TagHandler.GetValueForTag(RunModeTag))
        If Not _isLoadingScreen Then
            If Not _UserChangedScreen Then
                Try
                    If Not ServiceModeValues.Contains(ModeState.ToString()) AndAlso ServiceModeValues.Contains(RM) Then
                        SetServiceModeText("Run")
                        ModeState = CInt(RM)
                        CurrentScreen = sServiceScreenFile
                    ElseIf ServiceModeValues.Contains(ModeState.ToString()) AndAlso Not ServiceModeValues.Contains(RM) Then
                        SetServiceModeText("Service")
                        ModeState = CInt(RM)
                        CurrentScreen = sRunScreenFile
                    ElseIf Not AutoModeValues.Contains(ModeState.ToString()) AndAlso AutoModeValues.Contains(RM) Then
                        ModeState = CInt(RM)
                        SetServiceModeText("Service")
                        If (CurrentScreen <> sRunScreenFile) Then
                            CurrentScreen = sRunScreenFile
                        End If
                    ElseIf Not ModeState = CDbl(ManualModeValue) AndAlso RM = ManualModeValue Then
                        ModeState = CInt(ManualModeValue)
                        SetServiceModeText("Service")
                        If (CurrentScreen <> sRunScreenFile) Then
                            CurrentScreen = sRunScreenFile
                        End If
                    ElseIf Not ModeState = CDbl(RM) AndAlso AutoModeValues.Contains(RM) Then
                        ModeState = CInt(RM)
                        If (CurrentScreen <> sRunScreenFile) Then
                            CurrentScreen = sRunScreenFile
                        End If
                    ElseIf Not ModeState = CDbl(RM) AndAlso ServiceModeValues.Contains(RM) Then
                        ModeState = CInt(RM)
                        If (CurrentScreen <> sServiceScreenFile) Then
                            CurrentScreen = sServiceScreenFile
                        End If
                    Else
                        ' When the mode group is unchanged, the screen comes from two tag lookups:
                        ' HMIScreen_Mode_{RM} gives a name, and HMIScreen_{name} gives the file.
                        ' Example: RM "2" reads HMIScreen_Mode_2 as "Packing", then
                        ' HMIScreen_Packing gives the file. A missing tag at either step leaves
                        ' the screen unchanged.
                        Dim tagString As String = $"TAGGROUP::Beltador Environment Items::TAG::HMIScreen_Mode_{RM}"
                        If Me.TagHandler.TagExists(tagString) Then
                            Dim filename As String = CStr(TagHandler.GetValueForTag(tagString))
                            Dim filetagname As String = $"TAGGROUP::Beltador Environment Items::TAG::HMIScreen_{filename}"
                            If TagHandler.TagExists(filetagname) Then
                                Dim vfilename As String = CStr(TagHandler.GetValueForTag(filetagname))
                                If vfilename <> CurrentScreen Then
                                    ' set service/run mode radio button
                                    If AutoModeValues.Contains(RM) Then
                                        SetServiceModeText("Service")
                                    ElseIf ServiceModeValues.Contains(RM) Then
                                        SetServiceModeText("Run")
                                    Else
                                        SetServiceModeText("Service")
                                    End If

                                    ' The file is added to the refresh list and requested before
                                    ' it becomes CurrentScreen. A non-numeric RM makes CInt throw
                                    ' into the empty Catch, so nothing changes for that update.
                                    FileHandler.getInstance().AddFileToRefreshList(vfilename)
                                    FileHandler.getInstance().RequestSpecificFile(vfilename)
                                    ModeState = CInt(RM)
                                    CurrentScreen = vfilename
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' A value of "-1" or "True" shows the Reprints menu; any other value, or a missing value,
    ''' hides it.
    ''' </summary>
    Private Sub ProcessEnvironmentTagChanges()
        Dim printingEnabled As String = "TAGGROUP::Beltador Environment Items::TAG::EnablePrinting"
        Dim newValue As String = CStr(TagHandler.GetValueForTag(printingEnabled))
        If Not newValue Is Nothing Then
            If newValue.Equals("-1") OrElse newValue.Equals("True") Then
                mnuReprints.Visible = True
            Else
                mnuReprints.Visible = False
            End If
        Else
            mnuReprints.Visible = False
        End If

        Dim snifferTestEnabled As String = "TAGGROUP::Beltador Environment Items::TAG::SnifferTestEnabled"
        ' The value is an Object, so Equals matches only a string "-1" or "True". A boxed Boolean
        ' True would not match.
        Dim snifferEnabled = TagHandler.GetValueForTag(snifferTestEnabled)
        If Not snifferEnabled Is Nothing Then
            If snifferEnabled.Equals("-1") OrElse snifferEnabled.Equals("True") Then
                CheckAndStartSnifferTest()
                ' Once the menus are shown, nothing more is marshaled on later updates. (Available: Visible
                ' reads False while the File menu is closed.)
                If SnifferHistoryToolStripMenuItem.Available Then Exit Sub

                ' The menus are made visible on the form's UI thread, marshaled through a blocking
                ' Invoke when needed.
                If getInstance().InvokeRequired Then
                    getInstance().Invoke(Sub()
                                             SnifferHistoryToolStripMenuItem.Visible = True
                                             mnuSnifferTestEditor.Visible = True
                                         End Sub)
                Else
                    SnifferHistoryToolStripMenuItem.Visible = True
                    mnuSnifferTestEditor.Visible = True
                End If


                ' Exit Sub skips the hiding block below, which therefore runs only when the
                ' sniffer tag is absent or holds any other value.
                Exit Sub
            End If
        End If

        ' If our value is not correct, check if visability is set, then disable it
        If SnifferHistoryToolStripMenuItem.Available Then
            ' The menus are hidden only if they are currently available, so updates with the
            ' feature off do no marshaling once they are hidden.
            If getInstance().InvokeRequired Then
                getInstance().Invoke(Sub()
                                         SnifferHistoryToolStripMenuItem.Visible = False
                                         mnuSnifferTestEditor.Visible = False
                                     End Sub)
            Else
                SnifferHistoryToolStripMenuItem.Visible = False
                mnuSnifferTestEditor.Visible = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Reads every setting from the first row only, keyed by column name, and ignores columns it
    ''' doesn't know. A Nothing table does nothing. A table that has columns but no rows throws at
    ''' Rows(0).
    ''' </summary>
    Public Sub LoadHMISettings(ByVal settingTable As DataTable)
        If Not settingTable Is Nothing Then
            For Each dc As DataColumn In settingTable.Columns
                Dim colName As String = dc.ColumnName
                Select Case colName
                    Case "GridSize"
                        ' The cell is converted implicitly from Object, and the menu text shows
                        ' the value actually stored by ControlHandler.
                        ControlHandler.GetInstance().GridSize = settingTable.Rows(0)(dc.ColumnName)
                        GridSizeToolStripMenuItem.Text = "Grid Size: " & ControlHandler.GetInstance().GridSize
                    Case "ResetStepNumber"
                        TagHandler.ResetStepNumber = settingTable.Rows(0)(dc.ColumnName)
                    Case "InactiveBackgroundColor"
                        ' FromArgb takes one packed ARGB integer; for example, -16777216 (alpha
                        ' 255, RGB 0) is opaque black.
                        TagHandler.InactiveBackgroundColor = Color.FromArgb(settingTable.Rows(0)(dc.ColumnName))
                    Case "InactiveForegroundColor"
                        TagHandler.InactiveForegroundColor = Color.FromArgb(settingTable.Rows(0)(dc.ColumnName))
                    Case "ActiveBackgroundColor"
                        TagHandler.ActiveBackgroundColor = Color.FromArgb(settingTable.Rows(0)(dc.ColumnName))
                    Case "ActiveForegroundColor"
                        TagHandler.ActiveForegroundColor = Color.FromArgb(settingTable.Rows(0)(dc.ColumnName))
                    Case "DoneBackgroundColor"
                        TagHandler.DoneBackgroundColor = Color.FromArgb(settingTable.Rows(0)(dc.ColumnName))
                    Case "DoneForegroundColor"
                        TagHandler.DoneForegroundColor = Color.FromArgb(settingTable.Rows(0)(dc.ColumnName))
                    Case "ErrorBackgroundColor"
                        TagHandler.ErrorBackgroundColor = Color.FromArgb(settingTable.Rows(0)(dc.ColumnName))
                    Case "ErrorForegroundColor"
                        TagHandler.ErrorForegroundColor = Color.FromArgb(settingTable.Rows(0)(dc.ColumnName))
                    Case "InServiceModeTag"
                        InServiceModeTag = settingTable.Rows(0)(dc.ColumnName)
                        ' A non-empty tag adds the service-mode item once, since Contains prevents
                        ' duplicates. An empty tag removes it, marshaled through BeginInvoke when
                        ' called off the UI thread.
                        If Not InServiceModeTag = "" Then
                            If Not ConfigToolStripMenuItem.DropDownItems.Contains(ServiceModeToolStripMenuItem) Then
                                ConfigToolStripMenuItem.DropDownItems.Add(ServiceModeToolStripMenuItem)
                            End If
                        Else
                            If ConfigToolStripMenuItem.DropDownItems.Contains(ServiceModeToolStripMenuItem) Then
                                If MainMenuStrip.InvokeRequired Then
                                    MainMenuStrip.BeginInvoke(Sub() ConfigToolStripMenuItem.DropDownItems.Remove(ServiceModeToolStripMenuItem))
                                Else
                                    ConfigToolStripMenuItem.DropDownItems.Remove(ServiceModeToolStripMenuItem)
                                End If
                            End If
                        End If
                    Case "RunModeTag"
                        RunModeTag = CStr(settingTable.Rows(0)(dc.ColumnName))
                    Case "AutoModeValue"
                        ' Comma-separated list: "2,4" passes "2" and "4" to AddToRunModeValues.
                        ' The pieces are not trimmed, so "2, 4" passes " 4".
                        Dim ss() = settingTable.Rows(0)(dc.ColumnName).ToString().Split(",")
                        Dim i As Integer
                        For i = 0 To ss.Length - 1
                            AddToRunModeValues(ss(i))
                        Next
                    Case "ManualModeValue"
                        ManualModeValue = CStr(settingTable.Rows(0)(dc.ColumnName))
                    Case "ServiceModeValue"
                        ' Same comma splitting as the auto values, passing each untrimmed piece to
                        ' AddToServiceModeValues.
                        Dim ss() = settingTable.Rows(0)(dc.ColumnName).ToString().Split(",")
                        For Each item As String In ss
                            AddToServiceModeValues(item)
                        Next
                    Case "SecurityLoginTimeOut"
                        ' The cell is assigned without an explicit conversion, so the implicit
                        ' conversion to LogoutTime's type decides what it accepts.
                        SecurityManager.LogoutTime = settingTable.Rows(0)(dc.ColumnName)
                    Case "font_family"
                        ManualOperationHandler.getInstance().ManopFont_Family = settingTable.Rows(0)(dc.ColumnName)
                    Case "font_style"
                        ManualOperationHandler.getInstance().ManopFont_Style = settingTable.Rows(0)(dc.ColumnName)
                    Case "font_size"
                        ManualOperationHandler.getInstance().ManopFont_Size = settingTable.Rows(0)(dc.ColumnName)
                    Case "Scanner_DisableWaitTimeSeconds"
                        ' CInt rounds halves to even, so a stored "2.5" becomes 2 and "3.5"
                        ' becomes 4.
                        ControlHandler.GetInstance().Scanner_DisableWaitTime = CInt(settingTable.Rows(0)(dc.ColumnName))
                End Select
            Next
        End If

    End Sub
End Class
