' Opens a work order web page in a browser window and allows only one such window at a time.
' ShowWorkOrderAsync checks the permission and the id, then builds the page URL. Under
' WorkOrderEdgeLock it either refuses (cooldown active or a tracked window still running), starts
' a tracked msedge.exe in app mode, or falls back to shell launches. A shell launch returns no
' process to watch, so it arms a five-minute cooldown instead. The tracked process and its work
' order id are shared static state, cleared by the Exited handler, by
' RefreshWorkOrderEdgeProcessState, or by TryKillTrackedWorkOrderEdgeWhenOpenTagCleared, and every
' access takes the same lock.
Imports System.ComponentModel
Imports System.Net.Http
Imports System.Security.Policy
Imports MeldeNor
Imports AlveZa

Public Class WorkOrderHandler

    ''' <summary>
    ''' Lazily created instance returned by getInstance; all launch state below is Shared, so it is
    ''' common to every caller whatever instance they hold.
    ''' </summary>
    Private Shared wohInstance As WorkOrderHandler = Nothing

    '*************************************************************************************************************************************************************
    Public Shared Function getInstance() As WorkOrderHandler

        ' Created on the first call and reused on every later call.
        If (wohInstance Is Nothing) Then
            wohInstance = New WorkOrderHandler

        End If

        Return wohInstance

    End Function

    ''' <summary>
    ''' Protected, so code outside the class and its subclasses cannot use New and gets the instance
    ''' through getInstance.
    ''' </summary>
    Protected Sub New()


    End Sub

    ' Track the msedge.exe process we launch for work orders.
    Private Shared _workOrderEdgeProcess As Process = Nothing
    ''' <summary>
    ''' Guards the tracked process, its work order id and the cooldown deadline; Process.Exited is
    ''' raised on a thread-pool thread, so every read and write of those fields happens inside
    ''' SyncLock on this object.
    ''' </summary>
    Private Shared ReadOnly WorkOrderEdgeLock As New Object()

    ' If msedge.exe could not be started as a tracked process we use ShellExecute; that gives no process to track.
    ' Cool down launch attempts after such a fallback.
    Private Shared _workOrderShellFallbackBlockUntilUtc As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Added to UtcNow after each successful shell launch; the deadline starts at MinValue, so
    ''' there is no cooldown until the first fallback.
    ''' </summary>
    Private Shared ReadOnly WorkOrderShellFallbackBlock As TimeSpan = TimeSpan.FromMinutes(5)

    ''' <summary>
    ''' Set only when a tracked launch succeeds, and reset to Nothing whenever the tracked process
    ''' is dropped or a shell fallback is attempted.
    ''' </summary>
    Private Shared _lastTrackedWorkOrderOpenKey As String = Nothing

    ''' <summary>Resolves an msedge.exe path so we start one known executable (not necessarily the same PID as the window).</summary>
    Private Shared Function TryResolveMsEdgeExePath() As String
        ' Checked in order: 64-bit Program Files, 32-bit Program Files, then the per-user Edge SxS
        ' install; the first file that exists wins, and Nothing sends the caller to the shell
        ' fallbacks.
        Dim candidates = New String() {
            IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), "Microsoft", "Edge", "Application", "msedge.exe"),
            IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86), "Microsoft", "Edge", "Application", "msedge.exe"),
            IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Microsoft", "Edge SxS", "Application", "msedge.exe")
        }
        For Each c In candidates
            ' File.Exists returns False for missing or unreadable paths, so a bad candidate just
            ' moves on to the next.
            If Not String.IsNullOrWhiteSpace(c) AndAlso IO.File.Exists(c) Then
                Return c
            End If
        Next
        Return Nothing
    End Function

    Private Shared Sub DetachWorkOrderEdgeExitedHandler(p As Process)
        If p Is Nothing Then
            Return
        End If

        Try
            ' Any exception is swallowed so the caller's teardown steps still run.
            RemoveHandler p.Exited, AddressOf WorkOrderEdgeProcess_Exited
        Catch
        End Try
    End Sub

    ' Requires WorkOrderEdgeLock to be held by the caller. Clears the tracked handle if the process is gone or unreadable.
    Private Shared Sub RefreshWorkOrderEdgeProcessState()
        ' Nothing means no tracked launch, so there is nothing to check.
        If _workOrderEdgeProcess Is Nothing Then
            Return
        End If

        Try
            ' Refresh drops cached process information before HasExited is read.
            _workOrderEdgeProcess.Refresh()
            If _workOrderEdgeProcess.HasExited Then
                ' The handler is detached before Dispose so the dropped object no longer points at
                ' WorkOrderEdgeProcess_Exited; clearing both fields lets the next
                ' ShowWorkOrderAsync launch.
                DetachWorkOrderEdgeExitedHandler(_workOrderEdgeProcess)
                _workOrderEdgeProcess.Dispose()
                _workOrderEdgeProcess = Nothing
                _lastTrackedWorkOrderOpenKey = Nothing
            End If
        Catch
            ' If reading the process threw, the handle is treated as gone; each cleanup step has
            ' its own Try so one failure does not skip the rest, and both fields are still
            ' cleared.
            Try
                DetachWorkOrderEdgeExitedHandler(_workOrderEdgeProcess)
            Catch
            End Try
            Try
                _workOrderEdgeProcess.Dispose()
            Catch
            End Try
            _workOrderEdgeProcess = Nothing
            _lastTrackedWorkOrderOpenKey = Nothing
        End Try
    End Sub

    ''' <summary>True if this HMI started a work order msedge process and it is still running (not a thorough OS scan).</summary>
    Public Shared Function IsWorkOrderEdgeWindowOpen() As Boolean
        SyncLock WorkOrderEdgeLock
            ' Refreshing first makes the answer match what ShowWorkOrderAsync would see; only a
            ' process this class started counts.
            RefreshWorkOrderEdgeProcessState()
            Return _workOrderEdgeProcess IsNot Nothing AndAlso Not _workOrderEdgeProcess.HasExited
        End SyncLock
    End Function

    ' Releases the single-instance lock when the open tag for the current work order clears.
    ' Kills the Edge process recorded at launch for that work order.
    Public Shared Sub TryKillTrackedWorkOrderEdgeWhenOpenTagCleared(workOrderOpenKey As String)
        ' A blank key returns without touching state, so an empty tag value never kills a window.
        If String.IsNullOrWhiteSpace(workOrderOpenKey) Then
            Return
        End If

        SyncLock WorkOrderEdgeLock
            RefreshWorkOrderEdgeProcessState()
            If _workOrderEdgeProcess Is Nothing OrElse _workOrderEdgeProcess.HasExited Then
                Return
            End If
            ' The key must match ignoring case, e.g. tracked "WO-17" and argument "wo-17" match; a
            ' different work order's tag clearing leaves the current window open.
            If Not String.Equals(_lastTrackedWorkOrderOpenKey, workOrderOpenKey, StringComparison.OrdinalIgnoreCase) Then
                Return
            End If

            Dim p = _workOrderEdgeProcess
            ' The PID is read only for the log messages and stays 0 if Id cannot be read.
            Dim lockedPid = 0
            Try
                lockedPid = p.Id
            Catch
            End Try
            ' Avoid Kill() triggering our Exited handler while teardown is still running.
            Try
                DetachWorkOrderEdgeExitedHandler(p)
            Catch
            End Try
            Try

                Log.GetInstance().AddLogItem(String.Format("Work order Edge closing (PID {0}): Open tag cleared for '{1}'.", lockedPid, workOrderOpenKey),
                                             LogItem.BeltadorEvents.ManualOperationCompleted, LogLevel.Info)
            Catch
            End Try
            Try
                ' HasExited is checked again because the process may have ended since the refresh.
                ' A failed Kill is logged as a warning, but the handle is still disposed and both
                ' fields cleared below, so the single-instance block is released either way.
                If Not p.HasExited Then

                    p.Kill()

                End If
            Catch ex As Exception

                Try
                    Log.GetInstance().AddLogItem(String.Format("Work order Edge PID {0} kill failed after Open cleared.", lockedPid),
                                                 LogItem.BeltadorEvents.ManualOperationFailed, ex.Message, ex.StackTrace, LogLevel.Warn)
                Catch
                End Try

            End Try
            Try
                p.Dispose()
            Catch
            End Try
            _workOrderEdgeProcess = Nothing

            _lastTrackedWorkOrderOpenKey = Nothing

        End SyncLock
    End Sub

    ''' <summary>
    ''' Raised when the tracked process ends, because EnableRaisingEvents was set at launch.
    ''' </summary>
    Private Shared Sub WorkOrderEdgeProcess_Exited(sender As Object, e As EventArgs)
        SyncLock WorkOrderEdgeLock
            Try

                Log.GetInstance().AddLogItem("Work order Edge window closed (process exited).", LogItem.BeltadorEvents.ManualOperationCompleted, LogLevel.Info)

            Catch
            End Try
            Dim p = TryCast(sender, Process)
            Try
                ' State is cleared only when the sender is still the tracked process; otherwise
                ' the fields already hold a newer launch or Nothing.
                If p IsNot Nothing AndAlso ReferenceEquals(p, _workOrderEdgeProcess) Then

                    DetachWorkOrderEdgeExitedHandler(p)
                    p.Dispose()
                    _workOrderEdgeProcess = Nothing

                    _lastTrackedWorkOrderOpenKey = Nothing

                End If
            Catch
                ' If cleanup throws, tracking is cleared anyway so a new work order can still be
                ' opened.
                _workOrderEdgeProcess = Nothing
                _lastTrackedWorkOrderOpenKey = Nothing
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Launches a work order page in an Edge --app window and tracks the started msedge process.
    ''' </summary>
    Private Shared Function TryStartTrackedWorkOrderEdge(url As String) As Process
        ' No executable found means Nothing, which sends ShowWorkOrderAsync to the shell
        ' fallbacks.
        Dim exePath = TryResolveMsEdgeExePath()
        If String.IsNullOrWhiteSpace(exePath) Then
            Return Nothing
        End If
        Try
            ' With UseShellExecute False, Process.Start returns the started process object; the
            ' quotes keep the URL as one --app argument.
            Dim p = Process.Start(New ProcessStartInfo() With {
                                    .FileName = exePath,
                                    .Arguments = "--app=""" & url & """",
                                    .UseShellExecute = False
                                })
            If p Is Nothing Then
                Return Nothing
            End If
            ' Exited only fires when EnableRaisingEvents is True, so the handler can clear
            ' tracking when the window's process ends.
            p.EnableRaisingEvents = True
            AddHandler p.Exited, AddressOf WorkOrderEdgeProcess_Exited
            Return p
        Catch
            ' Any start failure is reported as Nothing, the same as a missing executable.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns True when a window was launched by any route, False when refused or when every
    ''' launch failed. The permission check is awaited before the lock because SyncLock cannot
    ''' contain Await.
    ''' </summary>
    Public Async Function ShowWorkOrderAsync(workOrderId As String, Optional requiredPermission As String = Nothing) As Task(Of Boolean)

        If Not String.IsNullOrEmpty(requiredPermission) Then
            Dim permitted As Boolean = Await LoginScreen.HasPermissions(requiredPermission, frmMainScreen.getInstance())
            If Not permitted Then

                Try
                    Log.GetInstance().AddLogItem($"Work order '{workOrderId}' was not opened: permission denied.", LogItem.BeltadorEvents.SecurityFailure, LogLevel.Warn)
                Catch
                End Try

                Return False
            End If
        End If

        ' The id is checked after the permission prompt, so a blank id is still prompted for
        ' first.
        If String.IsNullOrWhiteSpace(workOrderId) Then

            Try
                Log.GetInstance().AddLogItem("Work order launch rejected: blank work order id.", LogItem.BeltadorEvents.ManualOperationFailed, LogLevel.Warn)
            Catch
            End Try

            Return False
        End If

        Dim dseHost As String = DSEConnectionHandler.getInstance("localhost", 19336).Host
        Dim dsePort As String = DSEConnectionHandler.getInstance("localhost", 19336).Port

        ' Only the id is escaped, e.g. "A 1/2" becomes "A%201%2F2", so it cannot add query
        ' parameters or path segments.
        Dim workOrderUrl As String = $"http://{dseHost}:{dsePort}/WorkOrder?Action=Page&WorkOrder={Uri.EscapeDataString(workOrderId)}&Page=1"

        SyncLock WorkOrderEdgeLock
            ' Clears a process that ended without its Exited handler having run yet, before the
            ' checks below.
            RefreshWorkOrderEdgeProcessState()

            ' Checked before the live-window test because after a shell launch there is no handle,
            ' so this deadline is the only single-instance guard until it passes.
            If DateTime.UtcNow < _workOrderShellFallbackBlockUntilUtc Then

                Try
                    Log.GetInstance().AddLogItem(
                        $"Work order '{workOrderId}' was not opened: cooldown after a non-tracked launch (wait up to {CInt(WorkOrderShellFallbackBlock.TotalMinutes)} minutes, or restart the HMI).",
                        LogItem.BeltadorEvents.ManualOperationFailed,
                        LogLevel.Warn)
                Catch
                End Try

                Return False
            End If

            If _workOrderEdgeProcess IsNot Nothing Then

                Try
                    _workOrderEdgeProcess.Refresh()
                Catch

                End Try

            End If

            ' A running tracked window blocks any new work order, even the same id; it must close
            ' or be killed through TryKillTrackedWorkOrderEdgeWhenOpenTagCleared first.
            If _workOrderEdgeProcess IsNot Nothing AndAlso Not _workOrderEdgeProcess.HasExited Then

                Try
                    Log.GetInstance().AddLogItem(
                        $"Work order '{workOrderId}' was not opened: another work order window is already active (close it first).",
                        LogItem.BeltadorEvents.ManualOperationFailed,
                        LogLevel.Info)
                Catch
                End Try

                Return False
            End If

            ' Starting inside the lock means two concurrent calls cannot both pass the checks and
            ' open two windows.
            Dim tracked = TryStartTrackedWorkOrderEdge(workOrderUrl)

            If tracked IsNot Nothing Then
                _workOrderEdgeProcess = tracked

                _lastTrackedWorkOrderOpenKey = workOrderId

                Try
                    Log.GetInstance().AddLogItem($"Work order '{workOrderId}' opened in Edge (process-tracked; single-instance enforced until it closes).",
                                                 LogItem.BeltadorEvents.ManualOperationInitiated, LogLevel.Info)
                Catch
                End Try

                Return True
            End If

            ' A shell-launched window has no process, so no id is kept and
            ' TryKillTrackedWorkOrderEdgeWhenOpenTagCleared finds nothing to match.
            _lastTrackedWorkOrderOpenKey = Nothing
            Try
                ' Shell execute lets the system resolve "msedge.exe" by name instead of by the
                ' paths above; Using disposes whatever Process.Start returns, and skips disposal
                ' when that is Nothing.
                Using Process.Start(New ProcessStartInfo() With {
                                        .FileName = "msedge.exe",
                                        .Arguments = "--app=""" & workOrderUrl & """",
                                        .UseShellExecute = True
                                    })
                End Using


                ' The cooldown is set only after the start call returned without throwing; new
                ' launches are then refused for the next five minutes.
                _workOrderShellFallbackBlockUntilUtc = DateTime.UtcNow.Add(WorkOrderShellFallbackBlock)

                Try
                    Log.GetInstance().AddLogItem(
                        $"Work order '{workOrderId}' opened via shell (msedge.exe). Process not tracked; another work order is blocked for {CInt(WorkOrderShellFallbackBlock.TotalMinutes)} minutes.",
                        LogItem.BeltadorEvents.ManualOperationInitiated,
                        LogLevel.Warn)
                Catch
                End Try

                Return True
            Catch ex As Exception

                Try
                    Log.GetInstance().AddLogItem($"Work order '{workOrderId}' msedge.exe shell launch failed; trying default browser.",
                                                      LogItem.BeltadorEvents.ManualOperationFailed, ex.Message, ex.StackTrace, LogLevel.Warn)
                Catch
                End Try

                Try
                    ' With shell execute, a URL as FileName opens in the system's default handler
                    ' for http links.
                    Using Process.Start(New ProcessStartInfo() With {
                                        .FileName = workOrderUrl,
                                        .UseShellExecute = True
                                    })
                    End Using


                    ' The same cooldown applies, since this window cannot be tracked either.
                    _workOrderShellFallbackBlockUntilUtc = DateTime.UtcNow.Add(WorkOrderShellFallbackBlock)

                    Try
                        Log.GetInstance().AddLogItem(
                        $"Work order '{workOrderId}' opened via default browser. Process not tracked; another work order is blocked for {CInt(WorkOrderShellFallbackBlock.TotalMinutes)} minutes.",
                        LogItem.BeltadorEvents.ManualOperationInitiated,
                        LogLevel.Warn)
                    Catch
                    End Try

                    Return True
                Catch ex2 As Exception

                    Try
                        Log.GetInstance().AddLogItem($"Work order '{workOrderId}' failed to launch.",
                                                          LogItem.BeltadorEvents.ManualOperationFailed, ex2.Message, ex2.StackTrace, LogLevel.Error)
                    Catch
                    End Try

                    ' Both launches failed: no cooldown was set and tracking stays cleared, so the
                    ' next call tries again from the start.
                    Return False
                End Try
            End Try
        End SyncLock
    End Function


End Class
