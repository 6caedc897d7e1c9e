' Backs the main form's tool menus, each of which passes its work to the ControlHandler and
' TagHandler singletons or opens a child window. Export renames every display object before
' writing it out and renames it back afterwards. Import reads that XML back and moves the first
' display object row to (10, 10). A background check on load compares the update source's version
' file with the running version, then marshals back to the UI thread to show the update menu.
' CheckAndUpdateCacheFailures parses the engine's cache-failure text and drives a warning item on
' the menu strip that is created once and reused. Exit kills the engine processes before closing
' the HMI.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.ApplicationServices
Imports AlveZa
Imports MeldeNor
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security.Permissions

Imports DataservData
Imports System.Threading
Imports AlveZa.Components
Imports AlveZa.Global

Imports MeldeNor.HMI.Calibration
Imports MeldeNor.HMI.SystemTimeout
Imports MeldeNor.Tags.TagMultiStateNode
Imports MeldeNor.SnifferTests
Imports MeldeNor.SnifferTests.Viewer
Imports MeldeNor.SnifferTests.Ui
Imports MeldeNor.Cycle
Imports System.ComponentModel.Design
Imports DataservAnalytics
Imports AlveZa.Global.Models
Imports BeltadorMessaging

Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Net.Sockets
Imports SeldaVex.Controls.Capture
Imports System.ComponentModel
Imports MeldeNor.Tags

Partial Public Class frmMainScreen
    Inherits JumpListHelpers.JumpListMainFormBase
#Region "Variables/Properties/Delegates"

    ' these three handlers were temporarily branched until
    ' they where completely migrated to treeView

    'DSE host/port information

    'Required by the Windows Form Designer

#End Region

#Region "Undo/Redo Options"

    ''' <summary>
    ''' The list is rebuilt each time it opens, so it shows whatever CachedDataSet holds at that
    ''' moment. Each entry shows Item1 as its text and keeps the Item2 data set in its Tag for the
    ''' click handler.
    ''' </summary>
    Private Sub UndoToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles UndoToolStripMenuItem.DropDownOpening
        UndoToolStripMenuItem.DropDownItems.Clear()

        For i = 0 To ControlHandler.CachedDataSet.Count - 1
            Dim UndoToolStripSubMenuItem As New ToolStripMenuItem(ControlHandler.CachedDataSet.ElementAt(i).Item1)
            UndoToolStripSubMenuItem.Tag = ControlHandler.CachedDataSet.ElementAt(i).Item2
            UndoToolStripMenuItem.DropDownItems.Add(UndoToolStripSubMenuItem)
        Next
    End Sub

    Private Sub UndoToolStripMenuItem_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles UndoToolStripMenuItem.DropDownItemClicked
        ' The Tag set when the drop-down opened is converted to a DataSet here, so whichever entry
        ' is clicked restores exactly the snapshot it was built from.
        Dim toRestore As DataSet = e.ClickedItem.Tag
        ControlHandler.UndoAction(toRestore)
    End Sub

#End Region

    ''' <summary>
    ''' Awaiting keeps the UI thread free while the controls are fitted. Nothing is passed as the
    ''' argument.
    ''' </summary>
    Private Async Sub FitToGridToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FitToGridToolStripMenuItem.Click
        Await ControlHandler.GetInstance().FitControlsToGrid(Nothing)
    End Sub

    Private Sub CreateWireTestToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateWireTestToolStripMenuItem.Click
        Dim wDesigner = New WireTestDesigner With {
            .StartPosition = FormStartPosition.CenterParent
            }
        ' Shown modeless but owned by this form, so it stays above the main screen while the user
        ' keeps working.
        wDesigner.Show(Me)
    End Sub

#Region "Form Parsing"

    ''' <summary>
    ''' Applies a flat look: borders removed, then fixed colours for the inactive, active, done and
    ''' error tag states, then a Roboto font if that family is present.
    ''' </summary>
    Private Sub RemoveAllBordersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveAllBordersToolStripMenuItem.Click
        ControlHandler.GetInstance().RemoveAllBorders()
        Me.TagHandler.InactiveBackgroundColor = Color.FromArgb(255, 236, 240, 241)
        Me.TagHandler.InactiveForegroundColor = Color.Black
        Me.TagHandler.ActiveBackgroundColor = Color.FromArgb(255, 52, 152, 219)
        Me.TagHandler.ActiveForegroundColor = Color.White
        Me.TagHandler.DoneBackgroundColor = Color.FromArgb(255, 46, 204, 113)
        Me.TagHandler.DoneForegroundColor = Color.White
        Me.TagHandler.ErrorBackgroundColor = Color.FromArgb(255, 192, 57, 43)
        Me.TagHandler.ErrorForegroundColor = Color.White

        ' The settings form is never made visible; it is created only for its ApplyUpdate call and
        ' is closed and disposed straight after.
        Dim _frmHMISetting = New frmHMISetting
        _frmHMISetting.Visible = False
        _frmHMISetting.ApplyUpdate()
        _frmHMISetting.Close()
        _frmHMISetting.Dispose()

        ' When Roboto is missing, the existing fonts are left unchanged.
        If Not IsFontInstalled("Roboto") Then
            Dim message As New BeltadorMessaging.MessageDisplay("You should install Roboto.ttf to go along with the Flat UI you are implementing.",
                          BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay)
        Else
            ControlHandler.GetInstance().SetAllFonts(New Font("Roboto", 12))
        End If


    End Sub

    ''' <summary>
    ''' A font created from a family that is not installed falls back to another family, so its Name
    ''' no longer matches. For example, asking for "Roboto" on a machine without it gives a
    ''' different name and the method returns False.
    ''' </summary>
    Private Function IsFontInstalled(ByVal fontName As String) As Boolean

        Using testFont = New Font(fontName, 8)
            Return String.Compare(fontName, testFont.Name, StringComparison.InvariantCultureIgnoreCase) = 0
        End Using
    End Function

#End Region

    Private Sub frmMainScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Menu item images are scaled to 24 by 24 pixels before the first pass fills the menus.
        MainMenuStrip.ImageScalingSize = New Size(24, 24)
        ' The first pass loads the Run This Model quick-access entries.
        RunFirstPassUpdateTimer()
        ' The update source is read off the UI thread, as it may not answer at once.
        Task.Run(AddressOf CheckForUpdate)
    End Sub

    Private Sub PropogateAllOptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PropogateAllOptionsToolStripMenuItem.Click
        ' The screen is cached once, before all eight propagation steps, so a single snapshot
        ' holds the state from before the whole batch.
        ControlHandler.CacheScreenData("Propagate All Control Settings")
        Me.ControlHandler.PropogateBackgroundColor()
        Me.ControlHandler.PropogateForegroundColor()
        Me.ControlHandler.PropogateBorderStyle()
        Me.ControlHandler.PropogateFont()
        Me.ControlHandler.PropogateFormatString()
        Me.ControlHandler.PropogateHeight()
        Me.ControlHandler.PropogateWidth()
        Me.ControlHandler.PropagateTextAlignment()

    End Sub

    Private Sub CSSStyleNameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CSSStyleNameToolStripMenuItem.Click
        ' Only the CSS style is propagated here, and no snapshot is cached first, unlike the
        ' propagate-all command.
        Me.ControlHandler.PropagateCssStyle()
    End Sub

#Region "Revisions"

    Private Function ShowRevisions()
        ' The host and port come from the DSE connection handler. The
        ' %%SPECIAL::CONFIGURATIONDATAPATH%% token is passed to the viewer as literal text.
        Dim url = "HTTP://" + DSEConnectionHandler.getInstance("localhost", 19336).Host + ":" + DSEConnectionHandler.getInstance("localhost", 19336).Port + "/%%SPECIAL::CONFIGURATIONDATAPATH%%"
        Dim RevisionViewer = New BelvaZa.RecipeRevisionViewer(url)
        RevisionViewer.Show()
        Return True
    End Function

#End Region

    Private Sub FindReplaceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FindReplaceToolStripMenuItem.Click
        FindAndReplace()
    End Sub

    Private Sub FindAndReplace()
        ' InputBox returns an empty string on Cancel, so cancelling the find prompt ends the
        ' command before the replace prompt appears.
        Dim findString As String = InputBox("BaseText/Tag Find Statement:", "Find/Replace - Find")
        If Not String.IsNullOrEmpty(findString) Then
            Dim replaceString As String = InputBox("BaseText/Tag Replace Statement:", "Find/Replace - Replace")
            Dim handler = ControlHandler.GetInstance()
            ' The replace text goes through as entered, including an empty string.
            handler.FindReplace(findString, replaceString, True)
        End If

    End Sub

#Region "SetScreenExecutionState"

    Private Sub PreventScreenLock()
        ' With ES_CONTINUOUS the requested state stays in force for the thread until the next
        ' call, so neither the system nor the display idles into sleep.
        SetThreadExecutionState(EXECUTION_STATE.ES_CONTINUOUS Or EXECUTION_STATE.ES_SYSTEM_REQUIRED Or EXECUTION_STATE.ES_DISPLAY_REQUIRED)
    End Sub
#End Region

    Private Sub ImportControlsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportControlsToolStripMenuItem.Click
        Dim fDialog As OpenFileDialog = New OpenFileDialog()
        fDialog.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
        fDialog.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"
        ' Only an OK result continues. Anything that fails in the block is shown in a caution
        ' message, including a file with no DisplayObject table or no rows.
        If fDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                Dim controlSet As DataSet = New DataSet()
                controlSet.ReadXml(fDialog.FileName)

                ' Only the first DisplayObject row is moved, and the coordinates are written as
                ' text.
                controlSet.Tables("DisplayObject").Rows(0)("x") = "10"
                controlSet.Tables("DisplayObject").Rows(0)("y") = "10"

                Call ControlHandler.GetInstance.LoadScreenFromDataSet(controlSet, False, False, False)
            Catch ex As Exception
                Dim message As New MessageDisplay(ex.Message, Theme.Themes.Caution, ButtonType.Okay)
                message.ShowDialog()
            End Try

        End If
    End Sub

    Private Sub ExportControlsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportControlsToolStripMenuItem.Click
        ' With nothing selected, the whole main screen is exported.
        Dim control As DisplayObject = doMainScreen
        Dim selected = From ctrl In doMainScreen.DisplayControls.Cast(Of DisplayObject)
                       Where ctrl.Selected
        If selected.Count > 0 Then
            ' Of the selected controls, the shallowest is exported. For example, with selections
            ' at depth 2 and depth 0, the depth-0 control is chosen; ties keep selection order.
            control = (From ctrl In selected
                       Order By Depth(ctrl)).FirstOrDefault
        End If
        If MessageBox.Show($"Continue exporting control of type: {control.GetType()}?", "Export", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If
        Dim renameMap = New Dictionary(Of String, String)()
        ' The first pass stores each generated name with the control's real name. The second pass
        ' finds those generated names in the same map and restores the originals. For example,
        ' "Button1" becomes "<type>-1234" for the export, and the second call turns it back into
        ' "Button1".
        RenameControls(control, renameMap)
        ExportControls(control)
        RenameControls(control, renameMap)
    End Sub

    ' Recursively rename control fully qualified names (display objects)
    ' to avoid including fully qualified names in the exported data
    ' @see ExportControls
    Private Sub RenameControls(control As DisplayObject, renameMap As Dictionary(Of String, String))
        ' renamed to the same base name with a unique prefix
        ' if no prior renaming has occurred for this control,
        ' otherwise renamed to what it was prior to renaming
        If Not renameMap.ContainsKey(control.Name) Then
            ' The full type name plus the instance hash code gives each control its own temporary
            ' name.
            Dim name As String = String.Format("{0}-{1}", control.GetType(), control.GetHashCode())
            renameMap(name) = control.Name
            control.Name = name
        Else
            control.Name = renameMap(control.Name)
        End If

        ' recursive depth-first traversal of the child display objects
        For Each child As Control In control.DisplayControls
            ' Children that are not DisplayObject subclasses are neither renamed nor descended
            ' into.
            If child.GetType().IsSubclassOf(GetType(DisplayObject)) Then
                ' Each child's parent link is set to the control being walked, and Depth follows
                ' these links.
                CType(child, DisplayObject).ParentDisplayObject = control
                RenameControls(CType(child, DisplayObject), renameMap)
            End If
        Next
    End Sub

    ' depth of a control in a display object hierarchy
    Private Function Depth(control As DisplayObject) As Integer
        ' Hops are counted until doMainScreen is reached, so a direct child of the main screen has
        ' depth 0.
        Dim level = 0
        While control.ParentDisplayObject IsNot doMainScreen
            level += 1
            control = control.ParentDisplayObject
        End While
        Return level
    End Function

    ''' <summary>
    ''' Writes the control and the controls inside it to an XML file the user picks, in the form
    ''' Import Control(s) reads.
    ''' </summary>
    Private Sub ExportControls(control As DisplayObject)
        ' Result blocks the UI thread until the data set has been generated.
        Dim controlSet As DataSet = ControlHandler.GenerateScreenDataSet(control).Result
        Using fDialog As New SaveFileDialog With {.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"}
            ' A cancelled dialog writes nothing, and the caller still restores the names
            ' afterwards.
            If fDialog.ShowDialog() = DialogResult.OK Then controlSet.WriteXml(fDialog.FileName)
        End Using
    End Sub

#Region "Network Sniffer Test"

    Private Function EditSnifferTest()
        ' The tag key is built for group SniffTest. The edit window is only told whether the
        ' leak-rate tag exists.
        Dim leakRateTag As AlveZa.Components.Tags.Tag = TagHandler.GetInstance().Taglist.Tag(String.Format("TAGGROUP::{0}::TAG::StreamGlobalLeakRate", "SniffTest"))

        Dim _repository As SnifferTestHttpRepo = DSEConnectionHandler.getInstance("localhost", 19336).SnifferTestsRepo
        ' The repository comes from the same DSE connection handler used elsewhere in this file.
        Dim testWindow = New TestsEditWindow(_repository, leakRateTag IsNot Nothing)
        testWindow.ShowDialog()

        Return True
    End Function

    Private Sub SnifferHistoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SnifferHistoryToolStripMenuItem.Click
        RecordViewer.Repo = DSEConnectionHandler.getInstance("localhost", 19336).SnifferTestsRepo
        ' ResultsViewer is built from the form's host and port fields, while RecordViewer gets its
        ' repository through a shared property first.
        Dim history = New ResultsViewer(host, port)
        ' The history window is a WPF window shown modeless from WinForms, so it needs this call
        ' to receive keyboard input.
        System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(history)
        history.Show()
    End Sub
#End Region

#Region "FileUploadPrompt"

    Public Sub Show_FileUpload(request As FileUploadRequest)
        ' The Showing flag keeps a second upload dialog from opening while one is already up.
        If Not BelvaZa.FileUpload.Showing Then
            ' Invoke runs the dialog on the form's thread. Because ShowDialog is modal, the caller
            ' stays blocked until the user closes it.
            Me.getInstance().Invoke(Sub()
                                        With New BelvaZa.FileUpload(host, port, request)
                                            .ShowDialog(Me)
                                        End With
                                    End Sub)
        End If
    End Sub

#End Region

#Region "Re-Transmission Status"

    Public Sub CheckAndUpdateCacheFailures()
        ' This timer tick method goes to DSE to get the status of the last message sent.
        Try
            Dim recentFailure As String
            Dim currentCacheFPS As Integer

            Dim ds As New DataSet

            ' Add the partial XSD so that properly typed values are returned
            ds.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""DataServ_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            ' An empty host or port falls back to localhost and 19336, the same defaults the DSE
            ' handler uses elsewhere.
            ds.ReadBeltadorEngineXML("http://" & If(host = "", "localhost", host) & ":" & If(port = "", "19336", port) & "/GetCacheFailureStatus")

            ' Response String Format: "FPS:2,Host 1 down, Host 2 down, Host 3 down, Host 4 down"
            ' Split into "FPS:2" and the multiple host messages
            Dim response As String() = ds.Tables("Response").Rows(0)("ObjectData").ToString().Split(",")
            ' Text with no comma, such as "FPS:0", gives fewer than two parts. The method then
            ' returns early and the status item keeps its previous state.
            If response Is Nothing OrElse response.Length < 2 Then
                Exit Sub
            End If
            Dim fpsResponse = response(0)
            ' Split into "FPS" and the current FPS
            currentCacheFPS = Integer.Parse(fpsResponse.Split(":")(1))
            ' The host messages are joined again with commas. For example, "FPS:2,Host 1 down,Host
            ' 2 down" gives 2 FPS and "Host 1 down,Host 2 down".
            recentFailure = String.Join(",", response.Skip(1))
            ' The menu strip is updated only on the form's thread, through Invoke.
            Me.getInstance().Invoke(Sub() SetCacheStatusIcon(currentCacheFPS, recentFailure))

            Return
        Catch ex As Exception
            ' No need to report, it'll try again in a bit
        End Try
    End Sub

    ''' <summary>
    ''' Created on the first status update and reused afterwards. It stays Nothing until then.
    ''' </summary>
    Private CacheStatusMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' Shows the engine's re-transmission cache on the menu strip: a warning with the frames per
    ''' second and the recent failures as its tool tip while there are failures, nothing otherwise.
    ''' </summary>
    Private Sub SetCacheStatusIcon(fps As Integer, recentFailure As String)
        If CacheStatusMenuItem Is Nothing Then
            ' Right alignment places the warning at the far end of the menu strip, away from the
            ' menus.
            CacheStatusMenuItem = New ToolStripMenuItem With {.Image = My.Resources.warning, .Alignment = ToolStripItemAlignment.Right}
            MainMenuStrip.Items.Add(CacheStatusMenuItem)
        End If
        CacheStatusMenuItem.Text = $"Cache: {fps} FPS"
        CacheStatusMenuItem.ToolTipText = recentFailure
        ' The item is hidden whenever the failure text is blank, but its text still holds the
        ' latest FPS.
        CacheStatusMenuItem.Visible = Not String.IsNullOrWhiteSpace(recentFailure)
    End Sub

#End Region

#Region "ExitMenuOPtion"

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        'AlveZa no longer being initiated from DSE7 by command line. Close it here.
        Dim Processes() As Process = System.Diagnostics.Process.GetProcessesByName("AlveZa")
        If Processes Is Nothing OrElse Processes.Length = 0 Then
            MsgBox("No Engine was running, HMI will Exit")
        Else
            For Each p As Process In Processes
                Try
                    ' A process that cannot be killed is skipped, so the HMI still closes.
                    p.Kill()
                Catch ex As Exception

                End Try
            Next
        End If

        ' The exit is recorded in analytics before the HMI closes.
        Analytics.Instance.Form("Exit HMI and Engine (Menu)")

        Me.CloseHMI()

    End Sub

#End Region

#Region "ControlPanel"
    Private Sub FluidCalibrationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuFluidCalibration.Click
        Dim file As BeltaDorFile
        ' FileHandler returns Nothing when FluidCalibration.xml is empty or missing, and the
        ' prompt is then not shown.
        file = Me.FileHandler.GetFile("FluidCalibration.xml")
        If file Is Nothing Then
            MsgBox("File was empty or missing. Cannot show Fluid Calibration Prompt.")
        Else
            ' The calibration window gets the tag list and a delegate it can call to fetch engine
            ' table data.
            Dim FluidCalibration = New FluidCalibration(host, port, file, Me.TagHandler.Taglist, AddressOf Global.AlveZa.Global.Functions.GetTableDataFromDataservEngine)
            FluidCalibration.ShowDialog()
        End If
    End Sub

#End Region

#Region "CaptureData"

    Private Sub SetActiveCaptureData(bytes As Byte())
        Dim replayControl = New CaptureReplay(bytes) With {.CloseAction = Sub()
                                                                              ' Closing removes the last CaptureReplay in the
                                                                              ' form's controls.
                                                                              Me.Controls.Remove(Controls.OfType(Of CaptureReplay).Last())
                                                                              ' Add any tag cleanup here if needed.
                                                                          End Sub}
        ' Centres the replay horizontally, 20 pixels from the top. For example, a form 1000 wide
        ' and a control 400 wide give x = 300.
        replayControl.Location = New Point((Width / 2 - replayControl.Width / 2), 20)
        Me.Controls.Add(replayControl)
        replayControl.BringToFront()
    End Sub

#End Region

#Region "Seperate Program Applications"

    Private Sub ProcessSwitchImporterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProcessSwitchGeneratorToolStripMenuItem.Click
        Dim processSwitchWindow As ProcessSwitchImporter = New ProcessSwitchImporter()
        ' Both importers open modally, so the main screen waits until they close.
        processSwitchWindow.ShowDialog()
    End Sub

    Private Sub ServiceModeGeneratorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ServiceModeGeneratorToolStripMenuItem.Click
        Dim serviceModeWindow As ServiceModeImporter = New ServiceModeImporter()
        serviceModeWindow.ShowDialog()
    End Sub

#End Region

#Region "Application Updates"

    Private Function GetRemoteVersion() As String
        ' "version.txt" is appended directly, so UpdateSource must end with a path separator.
        Dim versionUrl As String = My.Settings.UpdateSource & "version.txt"
        Using client As New System.Net.WebClient()
            Dim remoteVersion As String = client.DownloadString(versionUrl)
            ' An empty download becomes an exception, so callers handle it like a failed download.
            ' Surrounding whitespace and line breaks are trimmed before returning.
            If String.IsNullOrEmpty(remoteVersion) Then
                Throw New Exception("Remote version file is empty.")
            End If
            Return remoteVersion.Trim()
        End Using
    End Function

    ''' <summary>
    ''' Shows the update menu when the update source names a newer version than the one running. A source
    ''' that can't be read leaves it hidden.
    ''' </summary>
    Private Sub CheckForUpdate()
        Try
            If New Version(GetRemoteVersion()) > My.Application.Info.Version Then
                ' This runs on a thread-pool thread from Task.Run, so the menu change is posted to
                ' the UI thread.
                Me.BeginInvoke(Sub() mnuUpdateAvailable.Visible = True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Asks the engine to apply the latest version now. Returns the engine's answer, or "Error" when
    ''' the version cannot be read or the engine refuses.
    ''' </summary>
    Private Function RunUpdateProcess() As String
        Try
            Dim response As New DataSet
            ' The remote version is read again here, so the engine is asked for whatever
            ' version.txt names at this moment.
            response.ReadBeltadorEngineXML(host, port, $"/ApplyDSVersionUpdate?Version={GetRemoteVersion()}")
            Dim row As DataRow = response.Tables("Response").Rows(0)
            ' Any status other than 1, a missing table or a missing row all end as "Error".
            ' FinishUpdate checks for that string.
            If row("ResponseStatus").ToString() <> "1" Then Return "Error"
            Return row("ObjectData").ToString()
        Catch ex As Exception
            Return "Error"
        End Try
    End Function

    Private Sub FinishUpdate(updateForm As Form, result As String)
        If result = "Error" Then
            Dim message As New BeltadorMessaging.MessageDisplay("There was an error in downloading the application update. Please contact support.",
                          BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay)
            ' After a failed update the update menu is hidden until a later check shows it again.
            mnuUpdateAvailable.Visible = False
        End If
        updateForm.Close()
        ' The form is re-enabled in every case, so callers disable it while the update runs.
        Me.Enabled = True
    End Sub

#End Region

#Region "Space Evenly"

    Private Sub HorizontalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HorizontalToolStripMenuItem.Click
        Me.ControlHandler.ParentalHorizontalSpaceEvenly()
    End Sub

    Private Sub VerticalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerticalToolStripMenuItem.Click
        Me.ControlHandler.ParentalVerticalSpaceEvenly()
    End Sub

    Private Sub HorizontalToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles HorizontalToolStripMenuItem1.Click
        Me.ControlHandler.SelectiveHorizontalSpaceEvenly()
    End Sub

    Private Sub VerticalToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles VerticalToolStripMenuItem1.Click
        Me.ControlHandler.SelectiveVerticalSpaceEvenly()
    End Sub

#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base class still disposes even when disposing the component list
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
