' Handlers on the main form's menus that first check a LoginScreen permission and then open a
' window or call the remote engine at the form's host and port. Recording and data capture open
' non-modal forms pointed at the base HTTP address; recording first loads a trigger configuration
' DataSet from the remote Video.xml. The two update-ignore handlers send a request to the engine,
' read one response row through a fixed schema, map its ObjectData text to a message and hide the
' update-available item. Other members save a screen's generated DataSet to a chosen file, open an
' upload dialog for file items marked "U" in the options table, and add, relabel or hide a
' failed-output-records menu item according to a count.
Imports DataservAnalytics
Imports MeldeNor
Imports MeldeNor.Video
Imports System.IO

Partial Public Class frmMainScreen
    Inherits JumpListHelpers.JumpListMainFormBase

    ''' <summary>
    ''' Only runs when the "recordScreen" permission check passes; without it the click does
    ''' nothing.
    ''' </summary>
    Private Async Sub mnuRecord_Click(sender As Object, e As EventArgs) Handles RecordScreenToolStripMenuItem.Click
        'Authentication check here
        If (Await LoginScreen.HasPermissions("recordScreen", frmMainScreen.getInstance())) = True Then
            'Log analytics
            Analytics.Instance.Form("Record Screen")

            ' Any failure in building the address, reading the schema or the remote XML, or
            ' creating the viewer is caught here, so no viewer is shown.
            Try
                Dim address As String = "HTTP://" & host & ":" & port & "/%%SPECIAL::CONFIGURATIONDATAPATH%%"

                ' Receives the trigger list that the viewer is built from.
                Dim config As New DataSet()
                Dim schema As String = "<?xml version=""1.0"" encoding=""UTF-8""?>" &
                                        "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" elementFormDefault=""qualified"" attributeFormDefault=""unqualified"">" &
                                        "          <!-- XML Schema Generated from XML Document on Fri Jun 23 2017 10:03:50 GMT-0400 (Eastern Daylight Time) -->" &
                                        "          <!-- with XmlGrid.net Free Online Service http://xmlgrid.net -->" &
                                        "       <xs:element name=""Triggers"">" &
                                        "              <xs:complexType>" &
                                        "                     <xs:sequence>" &
                                        "                            <xs:element name=""Trigger"">" &
                                        "                                   <xs:complexType>" &
                                        "                                          <xs:sequence>" &
                                        "                                                 <xs:element name=""Tag""></xs:element>" &
                                        "                                                 <xs:element name=""Val""></xs:element>" &
                                        "                                             </xs:sequence>" &
                                        "                                      </xs:complexType>" &
                                        "                               </xs:element>" &
                                        "                        </xs:sequence>" &
                                        "                 </xs:complexType>" &
                                        "          </xs:element>" &
                                        "   </xs:schema>"

                ' The schema must be loaded before ReadXml so the DataSet gets Triggers and
                ' Trigger tables with Tag and Val columns instead of inferring them from the
                ' document.
                config.ReadXmlSchema(New StringReader(schema))
                ' The string is treated as a URI, so the file is fetched from the remote host
                ' rather than from local disk.
                config.ReadXml(address & "Video.xml")

                ' The viewer gets the configuration path address in its constructor, while its
                ' Address property holds only the base scheme, host and port.
                Dim child = New RecordingViewer(address, config) With {
                    .Address = "HTTP://" & host & ":" & port
                }
                'Set screen information
                child.Text &= ": " & host

                'so that components are placed centered by default
                child.StartPosition = FormStartPosition.CenterParent

                ' Show rather than ShowDialog, so the main form stays usable while the viewer is
                ' open.
                child.Show()
            Catch ex As Exception
                'If we failed to load the file for recording configuration, show a red message
                Dim display = New BeltadorMessaging.MessageDisplay("Failed to load remote Video file", ex.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay)
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Needs the "EditRecipe" permission, not a revisions-specific one.
    ''' </summary>
    Private Async Sub ShowRevisionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewRevisionsToolStripMenuItem.Click
        If (Await LoginScreen.HasPermissions("EditRecipe", frmMainScreen.getInstance())) = True Then
            ' Covers the case where the code after the awaited check runs off the UI thread;
            ' ShowRevisions then goes through Invoke.
            If (Me.InvokeRequired) Then
                Me.Invoke(Sub() ShowRevisions())
            Else
                ShowRevisions()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Async Sub, so callers cannot await the export and do not see its exceptions.
    ''' </summary>
    Private Async Sub ExportScreenDataSet(screen As DisplayObject)
        ' The default file name joins the screen's full type name and its hash code, for example
        ' "SeldaVex.SomeScreen-12345678.xml".
        Dim addr As String = String.Format("{0}-{1}.xml", screen.GetType, screen.GetHashCode)

        Dim dlg = New SaveFileDialog
        dlg.FileName = addr
        dlg.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"
        dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' The screen DataSet is only generated after the user confirms, so cancelling the dialog
        ' does no remote or generation work.
        If (dlg.ShowDialog = Windows.Forms.DialogResult.OK) Then
            Dim scData As DataSet
            ' The dialog has closed by now, but dlg.FileName still holds the chosen path for the
            ' write below.
            scData = Await (SeldaVex.ControlHandler.GetInstance.GenerateScreenDataSet(screen))
            scData.WriteXml(dlg.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same permission-then-marshal pattern as the revisions handler, but with the
    ''' "EditSnifferTest" permission.
    ''' </summary>
    Private Async Sub EditSnifferTestToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuSnifferTestEditor.Click
        If (Await LoginScreen.HasPermissions("EditSnifferTest", frmMainScreen.getInstance())) Then
            If (Me.InvokeRequired) Then
                Me.Invoke(Sub() EditSnifferTest())
            Else
                EditSnifferTest()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a file item's Tag, which is the file path, to the operation letter chosen for it;
    ''' FileOptionClicked reads it.
    ''' </summary>
    Private options As Hashtable
    ''' <summary>
    ''' Works as a click handler for ToolStripItems whose Tag is a key in options.
    ''' </summary>
    Private Sub FileOptionClicked(sender As Object, e As EventArgs)
        Dim filename = CType(sender, ToolStripItem).Tag
        ' If the key is not in the table, the lookup gives Nothing, which does not equal "U", so
        ' the click does nothing.
        Dim op As String = CType(options.Item(filename), String)
        'If the operator decides to upload this file
        If (op = "U") Then
            'Create a new file request
            Dim req As New AlveZa.Global.Models.FileUploadRequest() With {
                .FilePath = filename
            }

            'Open the file upload form
            Dim upload = New BelvaZa.FileUpload(Me.host, Me.port, req)
            ' VB's "/" gives a Double, which is rounded to an Integer for Size; a 1000x600 main
            ' form gives a minimum of 500x150.
            upload.MinimumSize = New System.Drawing.Size(Me.Size.Width / 2, Me.Size.Height / 4)
            ' For the same 1000x600 form the starting size is 500x400, since 600 / 1.5 is 400.
            upload.Size = New System.Drawing.Size(Me.Size.Width / 2, Me.Size.Height / 1.5)
            upload.StartPosition = FormStartPosition.CenterParent
            ' TopMost together with the modal ShowDialog keeps the upload form in front until it
            ' closes.
            upload.TopMost = True
            upload.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Updates the menu strip of the form returned by getInstance, not necessarily Me, so it works
    ''' from any caller that has a count and summary.
    ''' </summary>
    Public Sub ShowFailedOutputRecords(ByVal count As Integer, ByVal summary As String)
        'Find failed output records menu option
        Dim FailedOutputRecordsMenu As ToolStripItem = Nothing
        ' Every top-level item is checked, so if several texts start with "Fail", the last one
        ' wins.
        For Each item As ToolStripItem In SeldaVex.frmMainScreen.getInstance.MainMenuStrip.Items
            If item.Text.StartsWith("Fail") Then
                FailedOutputRecordsMenu = item
            End If
        Next
        'If there are no failed output records
        'or the main menu item doesn't currently exist, 
        If count = 0 AndAlso FailedOutputRecordsMenu IsNot Nothing Then
            FailedOutputRecordsMenu.Visible = False
            Exit Sub
        End If
        If count > 0 AndAlso FailedOutputRecordsMenu IsNot Nothing Then
            ' Only the label changes on an existing item; its click handler keeps the summary it
            ' captured when it was created.
            FailedOutputRecordsMenu.Text = String.Format("Failed Output Records ({0})", count)
            FailedOutputRecordsMenu.Visible = True
            Exit Sub
        End If
        ' Negative counts match no branch and change nothing.
        If count > 0 AndAlso FailedOutputRecordsMenu Is Nothing Then
            FailedOutputRecordsMenu = New ToolStripMenuItem
            FailedOutputRecordsMenu.Text = String.Format("Failed Output Records ({0})", count)
            ' The lambda captures this call's summary, and clicking shows it in a plain
            ' MessageBox.
            AddHandler FailedOutputRecordsMenu.Click, Sub(sender As Object, args As EventArgs)
                                                          MessageBox.Show(summary)
                                                      End Sub
            ' The new label starts with "Fail", so later calls find this item in the loop above
            ' instead of adding another.
            SeldaVex.frmMainScreen.getInstance.MainMenuStrip.Items.Add(FailedOutputRecordsMenu)
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Needs the "recordCapture" permission and logs a "Record Capture" analytics form event before
    ''' opening anything.
    ''' </summary>
    Private Async Sub mnuResumeCapture_Click(sender As Object, e As EventArgs) Handles CaptureDataToolStripMenuItem.Click
        If (Await LoginScreen.HasPermissions("recordCapture", frmMainScreen.getInstance())) = True Then
            'Log analytics
            Analytics.Instance.Form("Record Capture")

            Try
                ' Only the form's creation, setup and Show are inside the Try; the permission
                ' check and analytics call are not.
                Dim form As New MeldeNor.Capture.DataCaptureForm

                form.Address = "HTTP://" & host & ":" & port
                'so that components are placed centered by default
                form.StartPosition = FormStartPosition.CenterParent
                ' The designer is loaded before Show and gets a delegate to SetActiveCaptureData,
                ' which the capture form can call back into this form.
                form.LoadDesigner(AddressOf SetActiveCaptureData)
                form.Show()
            Catch ex As Exception
                Dim display = New BeltadorMessaging.MessageDisplay("Failed to load Data Capture Form", ex.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' The sender must be a CaptureReplay, or the CType throws InvalidCastException; only a replay
    ''' placed directly in Me.Controls is removed.
    ''' </summary>
    Private Sub DeleteCaptureMessage(ByVal sender As Object, ByVal e As EventArgs)
        Dim view As SeldaVex.Controls.Capture.CaptureReplay = CType(sender, SeldaVex.Controls.Capture.CaptureReplay)
        Me.Controls.Remove(view)
    End Sub
    Private Async Sub mnuUpdates_Click(sender As Object, e As EventArgs) Handles mnuIgnoreAllUpdates.Click
        ' Checks the "UpdateSoftware" permission against Me, not against the getInstance form.
        If (Await LoginScreen.HasPermissions("UpdateSoftware", Me)) = True Then
            ' Version=All asks the engine to ignore every version, unlike the specific version
            ' sent by mnuIgnoreCurrentUpdate_Click.
            Dim ignoreAddress = String.Format("http://{0}:{1}/IgnoreDSVersionUpdate?Version=All", Me.host, Me.port)
            Dim check As New DataSet
            Dim schema As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
                                    "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
                                    "  <xs:element name=""BeltaDor_Response"">" &
                                    "    <xs:complexType>" &
                                    "      <xs:sequence>" &
                                    "        <xs:element name=""Response"">" &
                                    "          <xs:complexType>" &
                                    "            <xs:sequence>" &
                                    "              <xs:element name=""OriginalRequest"" type=""xs:string"" />" &
                                    "              <xs:element name=""RequestGUID"" type=""xs:string"" />" &
                                    "              <xs:element name=""ResponseStatus"" type=""xs:int"" />" &
                                    "              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" &
                                    "              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" &
                                    "              <xs:element name=""ObjectData"" type=""xs:string"" />" &
                                    "              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" &
                                    "            </xs:sequence>" &
                                    "          </xs:complexType>" &
                                    "        </xs:element>" &
                                    "      </xs:sequence>" &
                                    "    </xs:complexType>" &
                                    "  </xs:element>" &
                                    "</xs:schema>"

            ' The fixed schema makes ReadBeltadorEngineXML fill a "Response" table whose
            ' ObjectData column is read below.
            check.ReadXmlSchema(New StringReader(schema))
            AlveZa.Extensions.ReadBeltadorEngineXML(check, ignoreAddress)
            ' Expects at least one Response row and uses only the first one's ObjectData text.
            Dim response = check.Tables("Response").Rows(0)("ObjectData").ToString
            ' The match is an exact string compare, so any other text, including different casing,
            ' falls to the unexpected-response message.
            Select Case response
                Case "All Version Updates Ignored"
                    Dim display = New BeltadorMessaging.MessageDisplay("All updates will now be ignored.", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay)
                Case "Error Ignoring Update"
                    Dim display = New BeltadorMessaging.MessageDisplay("An error occurred while trying to ignore the update.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay)
                Case Else
                    Dim display = New BeltadorMessaging.MessageDisplay("Unexpected response from update service.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay)
            End Select

            'Set update notice to invisible; will check again at next execution
            mnuUpdateAvailable.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Ignores only the version from GetRemoteVersion; if no version comes back, it only cancels
    ''' the update timer.
    ''' </summary>
    Private Async Sub mnuIgnoreCurrentUpdate_Click(sender As Object, e As EventArgs) Handles mnuIgnoreCurrentUpdate.Click
        If (Await LoginScreen.HasPermissions("UpdateSoftware", Me)) = True Then
            Dim check As New DataSet
            Dim schema As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
                                    "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
                                    "  <xs:element name=""BeltaDor_Response"">" &
                                    "    <xs:complexType>" &
                                    "      <xs:sequence>" &
                                    "        <xs:element name=""Response"">" &
                                    "          <xs:complexType>" &
                                    "            <xs:sequence>" &
                                    "              <xs:element name=""OriginalRequest"" type=""xs:string"" />" &
                                    "              <xs:element name=""RequestGUID"" type=""xs:string"" />" &
                                    "              <xs:element name=""ResponseStatus"" type=""xs:int"" />" &
                                    "              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" &
                                    "              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" &
                                    "              <xs:element name=""ObjectData"" type=""xs:string"" />" &
                                    "              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" &
                                    "            </xs:sequence>" &
                                    "          </xs:complexType>" &
                                    "        </xs:element>" &
                                    "      </xs:sequence>" &
                                    "    </xs:complexType>" &
                                    "  </xs:element>" &
                                    "</xs:schema>"
            ' Loaded once before either branch, so both requests fill the same Response table
            ' shape.
            check.ReadXmlSchema(New StringReader(schema))

            Dim response As String
            Dim version = GetRemoteVersion()
            ' A Nothing or empty version means the remote end gave no version to ignore.
            If String.IsNullOrEmpty(version) Then
                'Use query by cancel timerout until the remote end is upgraded to.....
                Dim address = String.Format("http://{0}:{1}/CancelDSUpdateTimer", Me.host, Me.port)

                ' The CancelDSUpdateTimer reply is not inspected; the error message below is shown
                ' whatever it returns.
                AlveZa.Extensions.ReadBeltadorEngineXML(check, address)
                Dim display = New BeltadorMessaging.MessageDisplay("Unexpected error occurred from update service.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay)
                'Set update notice to invisible; will check again at next execution
                mnuUpdateAvailable.Visible = False
            Else
                ' The version is put into the query string as returned, for example
                ' "...?Version=2.4".
                Dim address = String.Format("http://{0}:{1}/IgnoreDSVersionUpdate?Version={2}", Me.host, Me.port, version)

                AlveZa.Extensions.ReadBeltadorEngineXML(check, address)
                'If everything worked, parse out response text/ID value
                response = check.Tables("Response").Rows(0)("ObjectData").ToString

                ' The expected success text here is "Current Version Update Ignored", which
                ' differs from the "All Version Updates Ignored" reply in the ignore-all handler.
                Select Case response
                    Case "Current Version Update Ignored"
                        Dim display = New BeltadorMessaging.MessageDisplay("The current update will now be ignored.", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay)
                    Case "Error Ignoring Update"
                        Dim display = New BeltadorMessaging.MessageDisplay("An error occurred while trying to ignore the update.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay)
                    Case Else
                        Dim display = New BeltadorMessaging.MessageDisplay("Unexpected response from update service.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay)
                End Select

                'Set update notice to invisible; will check again at next execution
                mnuUpdateAvailable.Visible = False
            End If

        End If

    End Sub
End Class
