' Handles the main screen's run, option-code, configuration, pilot, calibration, cycle-wipe and
' annotation menu actions, plus edit-mode shortcut keys. Most actions first await
' LoginScreen.HasPermissions with a named right. They then either write a GET-style request
' through DSEConnectionHandler or open a dialog built from the form's host and port fields.
' LoadAnnotations rebuilds the "Table Annotations" menu from a DataSet's ANNOTATION table. Its
' menu items hand their DataRow to TableAnnotation_Click through Tag.
Imports MeldeNor
Imports TelraNix
Imports TelraNix.QUANOTO
Imports BeltadorManualOperations
Imports BeltadorMessaging

Partial Public Class frmMainScreen
    Inherits JumpListHelpers.JumpListMainFormBase

#Region "Subs"
    ''' <summary>
    ''' The menu item's Tag must be a DataRow with Protected and SubmitParameter columns. A row
    ''' whose Protected value is false skips the login prompt and runs straight away.
    ''' </summary>
    Private Async Sub RunThisModelToolStripMenuItem_Click(sender As ToolStripMenuItem, e As EventArgs)
        Dim dRowTmp = CType(sender.Tag, DataRow)
        Dim bAuthorized = False

        If dRowTmp("Protected") Then
            bAuthorized = Await LoginScreen.HasPermissions("RunThisModel_QuickAccess_Run", Me)
        Else
            bAuthorized = True
        End If
        If bAuthorized Then
            ' Sends to localhost on port 19336, not to the host and port fields used elsewhere; a
            ' SubmitParameter of abc becomes the request "GET /abc".
            DSEConnectionHandler.getInstance("localhost", 19336).Write("GET /" & dRowTmp("SubmitParameter"))
        End If

    End Sub
    Private Async Sub txtOptionCodeNumberEntry_Click(sender As Object, e As EventArgs)

        If Await LoginScreen.HasPermissions("ManualOptionCodeEntry", frmMainScreen.getInstance) Then
            ' port is parsed to Integer only for this form, so a non-numeric port makes
            ' Integer.Parse throw before the dialog opens.
            Dim manualOptionEntryFormObj = New PriveTra.OptionCodeByPassForm(host, Integer.Parse(port))
            manualOptionEntryFormObj.StartPosition = FormStartPosition.CenterParent
            manualOptionEntryFormObj.ShowDialog(Me)
        End If

    End Sub
    Private Async Sub GalneLiaEntry_Click(sender As Object, e As EventArgs)
        If Await LoginScreen.HasPermissions("GalneLiaEntry", frmMainScreen.getInstance) Then
            Dim entryForm As New GalneLia.GalneLiaForm(String.Format("http://{0}:{1}/%%SPECIAL::CONFIGURATIONDATAPATH%%", host, port))
            entryForm.StartPosition = FormStartPosition.CenterParent
            entryForm.ShowDialog(Me)
        End If
    End Sub

    Private Async Sub pilotToolStripMenuItem_Click(sender As Object, e As EventArgs)
        If Await LoginScreen.HasPermissions("QUANOTO_PilotMode", frmMainScreen.getInstance) Then

            Dim pilotStart As New QUANOTOPilotStart(host, port)
            pilotStart.StartPosition = FormStartPosition.CenterParent
            ' The handler is attached before the modal ShowDialog, so a StartCycleReady raised
            ' while the pilot window is open reaches StartNewFillCycle.
            AddHandler pilotStart.StartCycleReady, AddressOf Me.StartNewFillCycle
            pilotStart.ShowDialog()

        End If

    End Sub

    ''' <summary>
    ''' Sends a start-cycle request handed on by a start window (the QUANOTO pilot run).
    ''' </summary>
    Private Sub StartNewFillCycle(sender As Object, command As String)
        ' The command string from the start window is written as given, with nothing added.
        DSEConnectionHandler.Write(command)
    End Sub

    ''' <summary>
    ''' Login is required by default. Only a DataRow Tag that has a non-null PasswordProtected
    ''' column can change that. A missing Tag, a missing column or a DBNull value all keep the
    ''' prompt. A row with PasswordProtected False opens the form directly.
    ''' </summary>
    Private Async Sub analogCalibrationToolStripMenuItem_Click(sender As Object, e As EventArgs)
        If TypeOf sender Is ToolStripMenuItem Then
            Dim bReqLogin As Boolean = True
            Dim tsmiSender = CType(sender, ToolStripMenuItem)
            Dim AnalogCalibrationData As DataRow = Nothing

            If Not tsmiSender.Tag Is Nothing AndAlso TypeOf tsmiSender.Tag Is DataRow Then
                AnalogCalibrationData = CType(tsmiSender.Tag, DataRow)
                If AnalogCalibrationData.Table.Columns.Contains("PasswordProtected") Then
                    If AnalogCalibrationData("PasswordProtected") IsNot DBNull.Value Then
                        bReqLogin = AnalogCalibrationData("PasswordProtected")
                    End If
                End If
            End If

            ' Both branches pass the same AnalogCalibration.xml path under
            ' FileHandler.ACTIVE_FILE_PATH, along with the clicked item's text.
            Dim strPath = System.IO.Path.Combine(FileHandler.ACTIVE_FILE_PATH, "AnalogCalibration.xml")
            If bReqLogin Then
                If Await LoginScreen.HasPermissions("RunAnalogCalibration", frmMainScreen.getInstance) Then
                    Dim frm As New frmRunAnalogCalibration()
                    frm.StartPosition = FormStartPosition.CenterScreen
                    frm.TopMost = True
                    frm.ShowForm(host, port, strPath, tsmiSender.Text)
                End If
            Else
                Dim frm As New frmRunAnalogCalibration()
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.TopMost = True
                frm.ShowForm(host, port, strPath, tsmiSender.Text)
            End If
        End If

    End Sub

#End Region

#Region "Subs"
    ''' <summary>
    ''' Runs on a thread-pool task so the caller is not blocked while the menu strip's handle does
    ''' not exist yet.
    ''' </summary>
    Private Sub LoadAnnotations(ds As DataSet)
        Task.Run(Sub()
                     ' Invoke needs a created handle, so the task polls every 100 ms until
                     ' MainMenuStrip has one.
                     Do Until MainMenuStrip.IsHandleCreated
                         Threading.Thread.Sleep(100)
                     Loop
                     ' All menu changes run on the UI thread through Invoke.
                     Me.MainMenuStrip.Invoke(Sub()

                                                 Dim ndx As Integer
                                                 Dim item As ToolStripMenuItem
                                                 Dim itemAnnotation As ToolStripMenuItem = Nothing
                                                 ' The existing top-level item is matched by its
                                                 ' exact text; if several match, the last one found
                                                 ' is used.
                                                 For Each item In MainMenuStrip.Items
                                                     If (item.Text.Equals("Table Annotations")) Then
                                                         itemAnnotation = item
                                                     End If
                                                 Next
                                                 ' Non-empty data creates the menu if needed and
                                                 ' refills it. An empty table removes and disposes
                                                 ' any existing menu, so the menu shows only while
                                                 ' annotations exist.
                                                 If ds.Tables("ANNOTATION").Rows.Count > 0 Then
                                                     If itemAnnotation Is Nothing Then
                                                         itemAnnotation = New ToolStripMenuItem("Table Annotations")
                                                         MainMenuStrip.Items.Add(itemAnnotation)
                                                     End If
                                                     ' remove old handlers
                                                     Try
                                                         ' Detaches TableAnnotation_Click from each old item,
                                                         ' from the last index down. Any exception is
                                                         ' swallowed so the Clear below still runs.
                                                         For ndx = itemAnnotation.DropDownItems.Count - 1 To 0 Step -1

                                                             Using tsmiSender As ToolStripMenuItem = itemAnnotation.DropDownItems(ndx)
                                                                 RemoveHandler tsmiSender.Click, AddressOf TableAnnotation_Click
                                                             End Using
                                                         Next
                                                     Catch ex As Exception

                                                     End Try
                                                     itemAnnotation.DropDownItems.Clear()

                                                     ' Each row becomes one item showing its Display
                                                     ' column, with the row kept in Tag for the click
                                                     ' handler; three rows give three items.
                                                     For Each row As DataRow In ds.Tables("ANNOTATION").Rows
                                                         Dim tmi As New ToolStripMenuItem
                                                         tmi.Text = row("Display")
                                                         tmi.Tag = row
                                                         itemAnnotation.DropDownItems.Add(tmi)

                                                         'add handler 
                                                         AddHandler tmi.Click, AddressOf TableAnnotation_Click
                                                     Next
                                                 ElseIf itemAnnotation IsNot Nothing Then
                                                     MainMenuStrip.Items.Remove(itemAnnotation)
                                                     itemAnnotation.Dispose()
                                                 End If
                                             End Sub) 'end invoke
                 End Sub)

    End Sub

#End Region ' Subs

    ''' <summary>
    ''' RunThisModel_Closed is attached before the modal dialog opens so it fires when the dialog
    ''' closes.
    ''' </summary>
    Private Async Sub ManualRunModelsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RunThisModelToolStripMenuItem.Click

        If Await LoginScreen.HasPermissions("CanRunThisModel", frmMainScreen.getInstance) Then
            Dim runThisModelNativeObj = New frmRunThisModelNative(host, port)
            runThisModelNativeObj.StartPosition = FormStartPosition.CenterParent

            AddHandler runThisModelNativeObj.FormClosed, AddressOf Me.RunThisModel_Closed

            runThisModelNativeObj.ShowDialog(Me)
        End If


    End Sub

    Private Async Sub WipeAllCyclesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuWipeAllCycles.Click

        Dim frm = New BeltadorMessaging.MessageDisplay("Warning, see below", "This action will cause a loss of historical data for any cycles now in progress, are you sure you wish to continue?", BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.YesNo)
        ' The confirmation comes before the permission check, so declining ends the action without
        ' a login prompt.
        If Not frm.DialogResult = System.Windows.Forms.DialogResult.Yes Then Return

        If Await LoginScreen.HasPermissions("CanWipeAllCycles", frmMainScreen.getInstance) Then

            ' A success message appears only after the reset request has been written.
            DSEConnectionHandler.Write("GET /ResetAllCycles")
            Dim m As New MessageDisplay("Cycles Wiped", BeltadorMessaging.Theme.Themes.Success, BeltadorMessaging.ButtonType.Okay)
        Else
            ' A failed permission check shows a denial message and sends nothing.
            Dim m As New MessageDisplay("Permission Denied", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay)

            Return
        End If


    End Sub

    ''' <summary>
    ''' Each shortcut acts only while ControlHandler.EditMode is on. F1 is tested first, so it
    ''' toggles the grid even with Ctrl held.
    ''' </summary>
    Private Async Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 AndAlso ControlHandler.EditMode Then
            ControlHandler.DrawGrid = Not ControlHandler.DrawGrid
            ' Toggling DrawGrid alone does not redraw, so the panel is invalidated to repaint with
            ' or without the grid.
            doMainScreen.DisplayPanel.Invalidate()
        ElseIf e.Control AndAlso e.KeyCode = Keys.S AndAlso ControlHandler.EditMode Then
            ' The save is awaited, so the handler finishes only after SaveScreen completes.
            Await SaveScreen()
        ElseIf e.Control AndAlso e.KeyCode = Keys.H AndAlso ControlHandler.EditMode Then
            Me.FindAndReplace()

        End If
    End Sub


End Class ' frmMainScreen
