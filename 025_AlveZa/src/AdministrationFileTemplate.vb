' A form for editing file templates and each template's field mappings. Both sit in one DataSet
' whose rows are shown in two list views, and each list item carries its DataRow in Tag. Picking
' one template filters its TemplateMapping rows by FileTemplate_Id into the mapping list, and
' edits in the controls are written straight back into the tagged rows. The FileTemplates property
' must be set before Load, because it supplies both the dataset the form reads and the baseline
' copy. Unsaved changes are found by comparing GetXml of the live dataset with that baseline.
' SaveData writes to a local folder, or to a remote service when DataPath starts with HTTP, and
' renews the baseline only on success.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports System.Text.RegularExpressions.Regex
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml

Public Class AdministrationFileTemplate

    ''' <summary>
    ''' Either a local folder or an HTTP URL. Local file names are appended to it by plain
    ''' concatenation (e.g. "{0}OUTPUTMAPPING.XML"), so a folder needs its trailing separator.
    ''' </summary>
    Private sDataPath As String
    Private dsFileTemplates As DataSet
    ''' <summary>
    ''' Snapshot taken when FileTemplates is set. The close check and SaveData compare its GetXml
    ''' with the live dataset, and it is replaced only after a save succeeds.
    ''' </summary>
    Private dsFileTemplates_Original As DataSet
    ''' <summary>
    ''' Set True while code fills controls, so that the change handlers UpdateTemplate and
    ''' UpdateMapping skip writing half-loaded control values into the rows.
    ''' </summary>
    Private bFormChanging = False

    ''' <summary>
    ''' Created on first use by ShowPicker and kept afterwards; its OnSelection event feeds
    ''' txtSource.
    ''' </summary>
    Private WithEvents _picker As AdministrationUniversalTagPicker

    ''' <summary>
    ''' Raised after a successful local save. Load subscribes ProcessEvent to it, so this form
    ''' rebuilds its template list from the dataset it passes.
    ''' </summary>
    Public Event FileTemplateDatasetAccepted(sender As Object, dsFileTemplates As DataSet, sDataPath As String)

    ''' <summary>
    ''' Lets outside code raise the event. Through ProcessEvent this replaces the form's dataset and
    ''' path with the ones passed in.
    ''' </summary>
    Public Sub RaiseDatasetEvent(sender As Object, dsFileTemplates As DataSet, sDataPath As String)
        RaiseEvent FileTemplateDatasetAccepted(sender, dsFileTemplates, sDataPath)
    End Sub

    ''' <summary>
    ''' Swaps in the passed dataset and path and rebuilds the template list from the FileTemplate
    ''' rows. The baseline copy is not touched here, so later change checks still compare against
    ''' the previous baseline.
    ''' </summary>
    Private Sub ProcessEvent(ByVal sender As Object, ByVal dsFileTemplates As DataSet, ByVal sDataPath As String)

        Me.dsFileTemplates = dsFileTemplates
        Me.sDataPath = sDataPath

        Me.lvTemplates.Items.Clear()

        Dim drFileTemplate As DataRow
        For Each drFileTemplate In dsFileTemplates.Tables("FileTemplate").Rows

            ' Items.Add returns the new ListViewItem. Storing the row itself in Tag means later
            ' edits through the tag change the dataset directly.
            lvTemplates.Items.Add(drFileTemplate.Item("Description")).Tag = drFileTemplate

        Next

    End Sub

    Public Property DataPath() As String
        Get
            Return Me.sDataPath
        End Get
        Set(ByVal Value As String)
            Me.sDataPath = Value
        End Set
    End Property

    Public Property FileTemplates() As DataSet
        Get
            Return Me.dsFileTemplates
        End Get
        Set(ByVal Value As DataSet)

            ' Assigning resets the change baseline. Set this once with freshly loaded data;
            ' setting it again would make pending edits look unchanged.
            Me.dsFileTemplates = Value
            Me.dsFileTemplates_Original = Me.dsFileTemplates.Copy()

        End Set
    End Property

    Private Sub AdministrationFileTemplate_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Unsaved-change check: "Yes" saves, "No" closes and drops the edits, and "Cancel" keeps
        ' the form open.
        If dsFileTemplates.GetXml <> dsFileTemplates_Original.GetXml Then

            Select Case MsgBox("File Template information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
                Case MsgBoxResult.Yes
                    SaveData()
                    ' SaveData renews the baseline only when the write succeeds, so a
                    ' still-different dataset means the save failed and the close is cancelled.
                    If dsFileTemplates.GetXml <> dsFileTemplates_Original.GetXml Then e.Cancel = True
                Case MsgBoxResult.Cancel
                    e.Cancel = True

            End Select

        End If

    End Sub

    Private Sub AdministrationFileTemplate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reports the form caption to the analytics singleton before anything is loaded.
        DataservAnalytics.Analytics.Instance.Form(Me.Text)

        ' Covers list and printer population, since adding combo items may raise handlers that
        ' would otherwise write into rows.
        bFormChanging = True

        Dim drFileTemplate As DataRow
        For Each drFileTemplate In dsFileTemplates.Tables("FileTemplate").Rows

            lvTemplates.Items.Add(drFileTemplate.Item("Description")).Tag = drFileTemplate

        Next

        Try

            Me.cboPrinter.DisplayMember = "Display"
            Me.cboPrinter.ValueMember = "Value"

            ' Must stay at index 0. EnableTemplateFields and PrintedCB_CheckedChanged pick index 0
            ' as the "not printed" default, and its value "DSESaveOnly" is what gets stored as
            ' PrinterName.
            Me.cboPrinter.Items.Add(New ObjectComboItem("Save Only (not printed)", "DSESaveOnly"))

            ' Each installed printer name is used as both display text and value, so a stored
            ' PrinterName is matched by exact name.
            For i = 0 To System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
                Dim printerItem As New ObjectComboItem(System.Drawing.Printing.PrinterSettings.InstalledPrinters(i), System.Drawing.Printing.PrinterSettings.InstalledPrinters(i))
                Me.cboPrinter.Items.Add(printerItem)
            Next

        Catch ex As Exception
            ' Printers added before the failure stay in the combo; only the rest are skipped.
            MessageBox.Show("Could not populate printers.")
        End Try

        bFormChanging = False

        ' Subscribed only at the end of Load, so the event raised before the form has loaded does
        ' not reach ProcessEvent.
        AddHandler Me.FileTemplateDatasetAccepted, AddressOf ProcessEvent

    End Sub

    Private Sub lvTemplates_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvTemplates.AfterLabelEdit

        ' A cancelled label edit gives a Nothing label; the row's Description is then left as it
        ' was.
        If e.Label Is Nothing Then Exit Sub
        CType(lvTemplates.Items(e.Item).Tag, DataRow).Item("Description") = e.Label

    End Sub

    ''' <summary>
    ''' Exactly one selected template loads its mappings and fills the template fields. No
    ''' selection, or several, clears and disables both the template and mapping panels.
    ''' </summary>
    Private Sub lvTemplates_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvTemplates.SelectedIndexChanged

        bFormChanging = True

        Me.lvMappings.Items.Clear()

        If Me.lvTemplates.SelectedItems.Count = 1 Then

            Dim drMappings As DataRow()
            ' The filter is built by concatenation, e.g. Id 3 gives "FileTemplate_Id=3". This
            ' works unquoted because the Id is numeric.
            drMappings = dsFileTemplates.Tables("TemplateMapping").Select("FileTemplate_Id=" & CType(lvTemplates.SelectedItems(0).Tag, DataRow).Item("FileTemplate_Id"))

            Dim drMapping As DataRow
            For Each drMapping In drMappings

                ' These rows already belong to TemplateMapping, so SetMapping only adds a list
                ' item for each.
                SetMapping(drMapping)

            Next

            EnableTemplateFields(True)

        Else

            EnableMappingFields(False)
            EnableTemplateFields(False)

        End If

        bFormChanging = False

    End Sub

    ''' <summary>
    ''' Toggles the template controls and, when enabling, loads them from the first selected
    ''' template, so it needs a selection. PrinterName, PrintConditional, Printed,
    ''' AvailableAsUnitReport and WordOutputFormat are checked for column existence and DBNull, so
    ''' data without those columns still loads.
    ''' </summary>
    Private Sub EnableTemplateFields(ByVal bEnabled As Boolean)

        cboTemplateType.Enabled = bEnabled
        txtTemplateFilePath.Enabled = bEnabled
        txtDestinationPath.Enabled = bEnabled
        chkReadSchema.Enabled = bEnabled
        chkWriteSchema.Enabled = bEnabled
        lvMappings.Enabled = bEnabled
        cmdUpload.Enabled = bEnabled
        cmdEdit.Enabled = bEnabled
        cboWordFormat.Enabled = bEnabled
        GenerateCachedResultOutputMappingsBtn.Enabled = bEnabled

        If bEnabled = True Then

            Dim drTemplate As DataRow = CType(Me.lvTemplates.SelectedItems(0).Tag, DataRow)

            'SET INFORMATION
            [Global].Functions.FillEnumCombo(cboTemplateType, BeltadorFileTemplate.FileTemplate.TemplateType.XML, CInt(drTemplate.Item("TemplateType")))
            ' The combo items filled here are later read back as ComboItem values by
            ' UpdateTemplate, which stores them as the TemplateType number.
            Me.chkReadSchema.Checked = CBool(drTemplate.Item("ReadSchema"))
            Me.chkWriteSchema.Checked = CBool(drTemplate.Item("WriteSchema"))
            Me.txtTemplateFilePath.Text = CStr(drTemplate.Item("TemplateFilePath"))
            Me.txtDestinationPath.Text = CStr(drTemplate.Item("TemplateDestinationPath"))

            ' Picks the combo entry whose value equals the stored name. If no installed printer
            ' matches, the combo keeps its previous selection; with no stored name it falls back
            ' to the save-only entry.
            If drTemplate.Table.Columns.Contains("PrinterName") = True AndAlso IsDBNull(drTemplate.Item("PrinterName")) = False Then

                For i As Integer = 0 To cboPrinter.Items.Count - 1
                    If CType(cboPrinter.Items(i), ObjectComboItem).Value = drTemplate.Item("PrinterName") Then
                        cboPrinter.SelectedIndex = i
                        bFormChanging = True
                        Exit For
                    End If
                Next

            Else
                cboPrinter.SelectedIndex = 0
            End If

            If drTemplate.Table.Columns.Contains("PrintConditional") = True AndAlso IsDBNull(drTemplate.Item("PrintConditional")) = False Then

                PrintConditionTB.Text = drTemplate.Item("PrintConditional")

            Else
                PrintConditionTB.Text = ""
            End If

            ' PrintedCB_CheckedChanged is not guarded by bFormChanging. If this unchecks the box,
            ' it also blanks the condition and resets the printer just loaded above.
            If drTemplate.Table.Columns.Contains("Printed") = True AndAlso IsDBNull(drTemplate.Item("Printed")) = False Then

                PrintedCB.Checked = drTemplate.Item("Printed")

            Else
                PrintedCB.Checked = False
            End If

            If drTemplate.Table.Columns.Contains("AvailableAsUnitReport") = True AndAlso IsDBNull(drTemplate.Item("AvailableAsUnitReport")) = False Then

                AvailableAsUnitReportChkBox.Checked = drTemplate.Item("AvailableAsUnitReport")

            Else
                AvailableAsUnitReportChkBox.Checked = False
            End If

            ' A missing column and a DBNull value both become 0 before the combo is filled.
            Dim vWordFormat As Object = If(drTemplate.Table.Columns.Contains("WordOutputFormat"), drTemplate.Item("WordOutputFormat"), 0)
            [Global].Functions.FillEnumCombo(cboWordFormat, Microsoft.Office.Interop.Word.WdSaveFormat.wdFormatDocument, CInt(If(IsDBNull(vWordFormat), 0, vWordFormat)))

        Else
            ' Only these four fields are cleared. Printer, condition and the print checkboxes keep
            ' showing their last values while disabled.
            Me.txtTemplateFilePath.Text = ""
            Me.txtDestinationPath.Text = ""
            Me.chkReadSchema.Checked = False
            Me.chkWriteSchema.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Toggles and fills the mapping controls from the first selected mapping, so enabling needs a
    ''' selection. cboWordFormat is toggled here too, so whichever of this and EnableTemplateFields
    ''' runs last decides its state.
    ''' </summary>
    Private Sub EnableMappingFields(ByVal bEnabled As Boolean)

        txtSource.Enabled = bEnabled
        txtDestination.Enabled = bEnabled
        udDestinationIndex.Enabled = bEnabled
        txtDestination.Enabled = bEnabled
        txtSample.Enabled = bEnabled
        txtIdentifier.Enabled = bEnabled
        cboWordFormat.Enabled = bEnabled
        udDecimalPlaces.Enabled = bEnabled

        If bEnabled = True Then

            Dim drMapping As DataRow = CType(Me.lvMappings.SelectedItems(0).Tag, DataRow)

            Try
                Me.txtSource.Text = CStr(drMapping.Item("Source"))
                Me.txtDestination.Text = CStr(drMapping.Item("Destination"))
                Me.txtSample.Text = CStr(drMapping.Item("SampleValue"))
                Me.txtIdentifier.Text = CStr(drMapping.Item("DestinationIdentifier"))
                Me.udDestinationIndex.Value = CDec(drMapping.Item("DestinationIndex"))

                ' A DBNull DecimalPlaces is replaced by 2 in the row itself. Merely selecting such
                ' a mapping therefore changes GetXml and triggers the save prompt on close.
                If drMapping.Item("DecimalPlaces") Is DBNull.Value Then
                    udDecimalPlaces.Value = 2
                    drMapping.Item("DecimalPlaces") = 2
                Else
                    udDecimalPlaces.Value = CDec(drMapping.Item("DecimalPlaces"))
                End If

                ' CBool of DBNull throws. The catch then shows the message and stack trace, and
                ' these two checkboxes keep their previous state.
                CanDisableChkBox.Checked = CBool(drMapping.Item("CanDisable"))
                CanUserOverrideChkBox.Checked = CBool(drMapping.Item("CanUserOverride"))

            Catch ex As Exception
                MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
            End Try

        Else

            Me.txtSource.Text = ""
            Me.txtDestination.Text = ""
            Me.txtSample.Text = ""
            Me.txtIdentifier.Text = ""
            Me.udDestinationIndex.Value = 0
            Me.udDecimalPlaces.Value = 0

            CanDisableChkBox.Checked = False
            CanUserOverrideChkBox.Checked = False

        End If

    End Sub

    ''' <summary>
    ''' Adds the row to TemplateMapping only if that exact instance, compared by reference with a
    ''' linear scan, is not already there. It then lists the row under its Destination. Every caller
    ''' in this form passes a row already in the table, so only the list item is added.
    ''' </summary>
    Private Sub SetMapping(ByVal dr As DataRow)

        Dim bAdd As Boolean = True
        For Each drExisting As DataRow In dsFileTemplates.Tables("TemplateMapping").Rows

            If drExisting Is dr Then

                bAdd = False
                Exit For

            End If

        Next

        Try

            If bAdd = True Then dsFileTemplates.Tables("TemplateMapping").Rows.Add(dr)

            lvMappings.Items.Add(dr.Item("Destination")).Tag = dr

        Catch ex As Exception
            ' A failed Rows.Add, or a failed list insert, is reported and the list is left without
            ' that item.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Exactly one selected mapping fills the mapping fields; otherwise they are cleared and
    ''' disabled. The flag stops the fill from echoing back through UpdateMapping.
    ''' </summary>
    Private Sub lvMappings_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvMappings.SelectedIndexChanged

        bFormChanging = True

        If Me.lvMappings.SelectedItems.Count = 1 Then

            EnableMappingFields(True)

        Else

            EnableMappingFields(False)

        End If

        bFormChanging = False

    End Sub

    ''' <summary>
    ''' Runs for any of ten template controls and rewrites every template field from the controls
    ''' each time, not just the one that changed. It relies on a selected template.
    ''' </summary>
    Private Sub UpdateTemplate(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTemplateType.SelectedIndexChanged, txtTemplateFilePath.TextChanged, txtDestinationPath.TextChanged, cboWordFormat.SelectedIndexChanged, chkReadSchema.CheckedChanged, chkWriteSchema.CheckedChanged, cboPrinter.SelectedIndexChanged, PrintConditionTB.TextChanged, PrintedCB.CheckedChanged, AvailableAsUnitReportChkBox.CheckedChanged

        If Not bFormChanging Then

            Dim drTemplate As DataRow = Me.lvTemplates.SelectedItems(0).Tag

            drTemplate.Item("WordOutputFormat") = CType(cboWordFormat.SelectedItem, ComboItem).Value
            drTemplate.Item("TemplateFilePath") = txtTemplateFilePath.Text
            drTemplate.Item("TemplateDestinationPath") = txtDestinationPath.Text
            drTemplate.Item("ReadSchema") = chkReadSchema.Checked
            drTemplate.Item("WriteSchema") = chkWriteSchema.Checked
            drTemplate.Item("TemplateType") = CType(cboTemplateType.SelectedItem, ComboItem).Value

            drTemplate.Item("Printed") = PrintedCB.Checked

            ' With Printed unchecked, PrintConditional and PrinterName are stored as empty strings
            ' whatever the controls show.
            If PrintedCB.Checked = True Then

                drTemplate.Item("PrintConditional") = PrintConditionTB.Text
                ' Printer items are ObjectComboItem while the type and format combos hold
                ' ComboItem, hence the different casts.
                If cboPrinter.SelectedItem IsNot Nothing Then drTemplate.Item("PrinterName") = CType(cboPrinter.SelectedItem, ObjectComboItem).Value

            Else
                drTemplate.Item("PrintConditional") = ""
                drTemplate.Item("PrinterName") = ""
            End If

            drTemplate.Item("AvailableAsUnitReport") = AvailableAsUnitReportChkBox.Checked

        End If

    End Sub

    ''' <summary>
    ''' Rewrites every mapping field from the controls on each change. udDecimalPlaces is not in the
    ''' Handles list, so its value is stored only when one of these other controls changes.
    ''' </summary>
    Private Sub UpdateMapping(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSource.TextChanged, udDestinationIndex.ValueChanged, txtDestination.TextChanged, txtSample.TextChanged, txtIdentifier.TextChanged, CanDisableChkBox.CheckedChanged, CanUserOverrideChkBox.CheckedChanged

        If Not bFormChanging Then

            Dim drMapping As DataRow = CType(Me.lvMappings.SelectedItems(0).Tag, DataRow)

            drMapping.Item("Source") = txtSource.Text
            drMapping.Item("DestinationIdentifier") = txtIdentifier.Text
            drMapping.Item("DestinationIndex") = udDestinationIndex.Value
            drMapping.Item("Destination") = txtDestination.Text
            drMapping.Item("SampleValue") = txtSample.Text
            drMapping.Item("DecimalPlaces") = udDecimalPlaces.Value
            drMapping.Item("CanDisable") = CanDisableChkBox.Checked
            drMapping.Item("CanUserOverride") = CanUserOverrideChkBox.Checked

            ' Keeps the list label, which is the Destination, in step with the text box.
            If (lvMappings.SelectedItems(0).SubItems(0).Text <> Me.txtDestination.Text) Then Me.lvMappings.SelectedItems(0).SubItems(0).Text = Me.txtDestination.Text

        End If

    End Sub

    Private Sub mnuNewTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNewTemplate.Click

        Dim drTemplate As DataRow = dsFileTemplates.Tables("FileTemplate").NewRow

        drTemplate.Item("TemplateType") = BeltadorFileTemplate.FileTemplate.TemplateType.XML
        ' Now.Ticks makes each new file name distinct, e.g. "%%SPECIAL::CONFIGURATIONDATAPATH%%"
        ' followed by a tick count and ".XML". ParseDestinationPath later replaces the token with
        ' DataPath.
        drTemplate.Item("TemplateFilePath") = "%%SPECIAL::CONFIGURATIONDATAPATH%%" & Now.Ticks.ToString & ".XML"
        drTemplate.Item("TemplateDestinationPath") = "\\SomeServer\SomeShare\SomeFile_%%SPECIAL::NOW.SORTDATE%%.xml"
        drTemplate.Item("ReadSchema") = False
        drTemplate.Item("WriteSchema") = False
        drTemplate.Item("Description") = "New Template"
        ' New templates default to PDF output, while a missing WordOutputFormat loads as 0 in
        ' EnableTemplateFields.
        drTemplate.Item("WordOutputFormat") = Microsoft.Office.Interop.Word.WdSaveFormat.wdFormatPDF

        dsFileTemplates.Tables("FileTemplate").Rows.Add(drTemplate)

        ' The new item is added unselected, so no template fields load until the user selects it.
        bFormChanging = True
        lvTemplates.Items.Add(drTemplate.Item("Description")).Tag = drTemplate
        bFormChanging = False

    End Sub

    Private Sub mnuDeleteTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeleteTemplate.Click

        ' Walks backwards so that RemoveAt does not shift the indices still to be visited.
        For i As Integer = Me.lvTemplates.Items.Count - 1 To 0 Step -1

            If Me.lvTemplates.Items(i).Selected = True Then

                Dim drTemplate As DataRow = lvTemplates.Items(i).Tag
                ' Rows.Remove takes the row out of the table rather than marking it deleted, so it
                ' disappears from the saved XML.
                dsFileTemplates.Tables("FileTemplate").Rows.Remove(drTemplate)
                lvTemplates.Items.RemoveAt(i)

            End If
        Next

    End Sub

    Private Sub mnuNewMapping_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNewMapping.Click

        ' A mapping can only be created for a single selected template, whose FileTemplate_Id it
        ' copies.
        If Me.lvTemplates.SelectedItems.Count = 1 Then

            Dim drMapping As DataRow = dsFileTemplates.Tables("TemplateMapping").NewRow

            drMapping.Item("Source") = "LITERAL::1"
            drMapping.Item("DestinationIdentifier") = "IDENTIFIER"
            drMapping.Item("DestinationIndex") = 0
            ' Ticks make the default Destination, which is also the list label, distinct between
            ' clicks.
            drMapping.Item("Destination") = "FIELD_" & Now.Ticks.ToString
            drMapping.Item("SampleValue") = "Default Sample"
            ' New mappings start with -1 decimal places; a DBNull value is shown as 2 instead.
            drMapping.Item("DecimalPlaces") = -1
            drMapping.Item("CanDisable") = False
            drMapping.Item("CanUserOverride") = False

            drMapping.Item("FileTemplate_Id") = CType(lvTemplates.SelectedItems(0).Tag, DataRow).Item("FileTemplate_Id")

            dsFileTemplates.Tables("TemplateMapping").Rows.Add(drMapping)

            SetMapping(drMapping)

        End If

    End Sub

    Private Sub mnuDeleteMapping_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeleteMapping.Click

        ' Walks backwards for the same index-shifting reason as template deletion.
        For i As Integer = Me.lvMappings.Items.Count - 1 To 0 Step -1

            If Me.lvMappings.Items(i).Selected = True Then
                Dim drMapping As DataRow = lvMappings.Items(i).Tag
                dsFileTemplates.Tables("TemplateMapping").Rows.Remove(drMapping)
                lvMappings.Items.RemoveAt(i)

            End If
        Next

    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        SaveData()

    End Sub

    Private Sub SaveData()

        ' Nothing is written when the XML matches the baseline.
        If Me.dsFileTemplates.GetXml <> Me.dsFileTemplates_Original.GetXml Then

            'If this appears to be a remote service call, the dataset is sent to the server instead.
            If Me.sDataPath.ToUpper.StartsWith("HTTP") Then

                ' Remote save: the dataset is written to a temp file, wrapped as
                ' "FileTemplate.xml", serialized to Base64 and sent in a PutFile query. A
                ' ResponseStatus of 1 in the first response row means success.
                Dim oUri As New Uri(Me.sDataPath)
                Dim sHost As String = oUri.Host
                ' Uri.Port gives the scheme default (80 for http) when the URL has none; CInt
                ' turns it back into a number for the call.
                Dim sPort As String = oUri.Port

                ' GetTempFileName creates an empty file. It is deleted after the call, and any
                ' delete error is ignored.
                Dim sTempFile As String = System.IO.Path.GetTempFileName
                Me.dsFileTemplates.WriteXml(sTempFile)

                Dim cDSF = New BeltaDorFile(sTempFile)
                cDSF.Name = "FileTemplate.xml"

                Dim dsData As New DataSet
                Try

                    dsData.ReadBeltadorEngineXML(sHost, CInt(sPort), "PutFile?File=" & [Global].Functions.SerializeToBase64(cDSF), 0)

                    If dsData.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then

                        ' Only a confirmed remote write renews the baseline. The remote branch
                        ' does not raise FileTemplateDatasetAccepted.
                        Me.dsFileTemplates_Original = Me.dsFileTemplates.Copy

                    Else

                        MsgBox("Failed to write File Template Dataset: " & dsData.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")

                    End If

                Catch ex As Exception
                    MsgBox("Failed to write File Template Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try

                Try
                    System.IO.File.Delete(sTempFile)
                Catch ex As Exception

                End Try

            Else

                Try
                    ' The backup writer receives both the new data and the baseline.
                    [Global].Functions.WriteDatasetWithBackup(Me.sDataPath, "FileTemplate.xml", Me.dsFileTemplates, Me.dsFileTemplates_Original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving File Template Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    ' Exiting here skips the event and leaves the baseline alone, so the data
                    ' stays "changed" and FormClosing will cancel.
                    Exit Sub
                End Try

                ' Raised before the baseline is renewed, so the subscribed ProcessEvent rebuilds
                ' the template list from this same dataset.
                RaiseEvent FileTemplateDatasetAccepted(Me, dsFileTemplates, sDataPath)

                Me.dsFileTemplates_Original = Me.dsFileTemplates.Copy

            End If

        End If

    End Sub

    Private Sub cmdUpload_Click(sender As Object, e As EventArgs) Handles cmdUpload.Click

        If Me.txtTemplateFilePath.Text IsNot String.Empty Then

            Dim ofdUpload As New OpenFileDialog
            ofdUpload.Multiselect = False
            ofdUpload.Title = "Select Template File"

            If ofdUpload.ShowDialog() = DialogResult.OK Then

                'Need to attempt to create the file on the configuration server in the specified directory
                If Me.sDataPath.ToUpper.StartsWith("HTTP") Then

                    ' Remotely, the raw path text, including any %% token, is sent as the target
                    ' path; the local branch resolves tokens first.
                    UploadFileToHTTP(ofdUpload.FileName, Me.txtTemplateFilePath.Text)

                Else

                    CopyFileToLocal(ofdUpload.FileName, Me.txtTemplateFilePath.Text)

                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Sends a local file to the remote service under the given path. The path and the Base64
    ''' payload are appended to the query as-is. The response is read but not inspected, so no
    ''' success or failure is reported.
    ''' </summary>
    Private Sub UploadFileToHTTP(sSourcePath As String, sDestinationPath As String)

        Dim dsf As New BeltaDorFile(sSourcePath)
        Dim ds As New DataSet

        Dim oUri As New Uri(sDataPath)
        Dim sHost As String = oUri.Host
        Dim sPort As String = oUri.Port

        'Since I'm anticipating some rapid fire changes to this function, I'm using a basic response schema definition so we can save and worry about it later.

        'Assume that anything sent over HTTP is for the remote configuration WebService
        ds.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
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
"</xs:schema>"))

        ' The schema loaded above gives the response columns declared types, such as
        ' ResponseStatus as int, before the reply is read into ds.
        ds.ReadBeltadorEngineXML(sHost, CInt(sPort), "PutFile?Path=" & sDestinationPath & "&File=" & [Global].Functions.SerializeToBase64(dsf), 0)

    End Sub

    Private Sub CopyFileToLocal(sSourcePath As String, sDestinationPath As String)

        Dim sParsedPath As String = ParseDestinationPath(sDestinationPath)

        Try

            ' File.Copy without overwrite fails if the target exists, and that is reported through
            ' the failure message below.
            System.IO.File.Copy(sSourcePath, sParsedPath)
            ' Both messages show the unresolved path text, not the resolved target.
            MsgBox("File '" & sSourcePath & "'" & vbCrLf & "Copied To:" & vbCrLf & "File '" & sDestinationPath & "'", MsgBoxStyle.Information, "Copy Successful")

        Catch ex As Exception
            MsgBox("Failed to copy file '" & sSourcePath & "'" & vbCrLf & "To:" & vbCrLf & "File '" & sDestinationPath & "'" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Copy Failed")
        End Try

    End Sub

    ''' <summary>
    ''' Resolves a template path: the whole string is upper-cased, the data-path token is replaced,
    ''' and a result with no backslash gets DataPath prepended. With DataPath "C:\Cfg\",
    ''' "%%special::configurationdatapath%%12.xml" becomes "C:\Cfg\12.XML", and "tpl.docx" becomes
    ''' "C:\Cfg\TPL.DOCX".
    ''' </summary>
    Private Function ParseDestinationPath(ByVal sDestinationPath As String) As String

        Dim sParsedPath = sDestinationPath

        ' Upper-casing first lets the token match in any casing, since Replace compares
        ' case-sensitively here.
        sParsedPath = Replace(sDestinationPath.ToUpper, "%%SPECIAL::CONFIGURATIONDATAPATH%%", sDataPath)

        If sParsedPath.Contains("\") = False Then
            sParsedPath = sDataPath & sParsedPath
        End If

        Return sParsedPath

    End Function

    ''' <summary>
    ''' Reads the template file's text, from the remote service or from the resolved local path, and
    ''' opens it in a text editor. Accepted text comes back through SetNewText.
    ''' </summary>
    Private Sub cmdEdit_Click(sender As Object, e As EventArgs) Handles cmdEdit.Click

        If Me.txtTemplateFilePath.Text IsNot String.Empty Then

            Dim bIsRemote As Boolean = Me.sDataPath.ToUpper.StartsWith("HTTP")
            Dim sFileText As String = ""

            If bIsRemote = True Then

                'Could use XML but this is quicker/easier/less typing and prone to error at present.

                Dim dsReturn As New DataSet
                ' Gives the GetFile response its column types before the XML is read.
                dsReturn.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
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
    "</xs:schema>"))


                Try

                    Dim oUri As New Uri(Me.sDataPath)
                    Dim sHost As String = oUri.Host
                    Dim sPort As String = oUri.Port

                    ' Unlike the PutFile calls, the read is a plain DataSet.ReadXml on a URL built
                    ' from the data path's scheme, host and port.
                    dsReturn.ReadXml(oUri.Scheme & "://" & sHost & ":" & sPort & "/GetFile?Path=" & Me.txtTemplateFilePath.Text)

                    Dim dsfFile As BeltaDorFile = [Global].Functions.DeserializeFromBase64(dsReturn.Tables(0).Rows(0).Item("ObjectData"))

                    ' The returned file bytes are decoded as UTF-8 text for the editor.
                    sFileText = System.Text.Encoding.UTF8.GetString(dsfFile.FileBytes)

                Catch ex As Exception
                    MsgBox("Could not load remote file text." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Remote File Failure")
                    Exit Sub
                End Try

            Else

                Dim sFilePath As String = ParseDestinationPath(Me.txtTemplateFilePath.Text)

                Try
                    sFileText = System.IO.File.ReadAllText(sFilePath)
                Catch ex As Exception

                    MsgBox("Could not load file '" & sFilePath & "'." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "File I/O Failure")
                    Exit Sub

                End Try

            End If

            Dim freTextEditor As New Tools_TextReceiver
            ' A new editor is created, and its handler attached, on each click.
            AddHandler freTextEditor.TextAccepted, AddressOf SetNewText
            freTextEditor.DisplayDialog(sFileText)

        End If

    End Sub

    ''' <summary>
    ''' Writes edited template text back to where cmdEdit read it: remotely through PutFile with the
    ''' raw path text, or locally to the resolved path, overwriting it.
    ''' </summary>
    Private Sub SetNewText(sender As Object, sReturn As String)

        If Me.sDataPath.ToUpper.StartsWith("HTTP") = True Then

            'Requires writing the return value to a datafile instance.
            Try
                ' The text goes into a temp file because the remote call sends a file wrapper.
                ' File.WriteAllText uses UTF-8 without a byte-order mark.
                Dim oUri As New Uri(Me.sDataPath)
                Dim sHost As String = oUri.Host
                Dim sPort As String = oUri.Port

                Dim sTempFile As String = Path.GetTempFileName
                File.WriteAllText(sTempFile, sReturn)

                Dim cDSF = New BeltaDorFile(sTempFile)

                Dim ds As New DataSet
                ds.ReadBeltadorEngineXML(sHost, CInt(sPort), "PutFile?Path=" & Me.txtTemplateFilePath.Text & "&File=" & [Global].Functions.SerializeToBase64(cDSF), 0)

                ' Success again means a ResponseStatus of 1 in the first response row. Any other
                ' value shows the returned ObjectData as the reason.
                If ds.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then

                    MsgBox("File Saved", MsgBoxStyle.Information, "Success")

                Else
                    MsgBox("Failed to Save File: " & ds.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                End If

                Try
                    File.Delete(sTempFile)
                Catch ex As Exception

                End Try

            Catch ex As Exception
                MsgBox("Failed to Save File: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
            End Try

        Else
            Dim sLocalPath As String = ParseDestinationPath(Me.txtTemplateFilePath.Text)

            Try
                File.WriteAllText(sLocalPath, sReturn)
                MsgBox("File Saved", MsgBoxStyle.Information, "Success")
            Catch ex As Exception
                MsgBox("Could not write file '" & sLocalPath & "'." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "File I/O Failure")
            End Try

        End If

    End Sub

    Private Sub cmdSetSource_Click(sender As Object, e As EventArgs) Handles cmdSetSource.Click
        ShowPicker()
    End Sub

    ''' <summary>
    ''' Creates the picker once, with the DataPath current at that moment. Later calls only show it
    ''' again, so a later DataPath change does not reach it.
    ''' </summary>
    Private Sub ShowPicker()

        If _picker Is Nothing = True Then
            _picker = New AdministrationUniversalTagPicker
            _picker.DisplayForm(Me.DataPath)
        End If
        _picker.Visible = True

    End Sub

    Private Sub SourceChanged(data As String) Handles _picker.OnSelection

        ' Setting the text raises TextChanged, so UpdateMapping stores the picked value into the
        ' selected mapping row.
        Me.txtSource.Text = data

    End Sub

    ''' <summary>
    ''' Shows the print panel when Printed is checked. Unchecking also clears the condition and
    ''' selects the save-only printer. This runs alongside UpdateTemplate for the same event and is
    ''' not guarded by bFormChanging.
    ''' </summary>
    Private Sub PrintedCB_CheckedChanged(sender As Object, e As EventArgs) Handles PrintedCB.CheckedChanged

        If PrintedCB.Checked = True Then

            PrintPanel.Visible = True

        Else
            PrintPanel.Visible = False
            PrintConditionTB.Text = ""
            cboPrinter.SelectedIndex = 0

        End If

    End Sub

    ''' <summary>
    ''' Reads the output-mapping file from DataPath with a fixed schema. For each distinct
    ''' CACHEDRESULT method among the mappings it adds an OUTPUTMAPPING with four Mapping rows, then
    ''' writes the whole set back remotely or locally with backup. Any exception ends the method
    ''' silently.
    ''' </summary>
    Private Sub GenerateCachedResultOutputMappingsBtn_Click(sender As Object, e As EventArgs) Handles GenerateCachedResultOutputMappingsBtn.Click

        Try

            Dim ds As New DataSet
            ds.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" &
        "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
        "  <xs:element name=""OUTPUTMAPPINGS"">" &
        "    <xs:complexType>" &
        "      <xs:sequence>" &
        "        <xs:element name=""OUTPUTMAPPING"">" &
        "          <xs:complexType>" &
        "            <xs:sequence>" &
        "              <xs:element name=""Name"" type=""xs:string"" />" &
        "              <xs:element name=""Display"" type=""xs:string"" />" &
        "              <xs:element name=""Table"" type=""xs:string"" />" &
        "              <xs:element maxOccurs=""unbounded"" name=""Mapping"">" &
        "                <xs:complexType>" &
        "                  <xs:sequence>" &
        "                    <xs:element name=""Source"" type=""xs:string"" />" &
        "                    <xs:element name=""Destination"" type=""xs:string"" />" &
        "                  </xs:sequence>" &
        "                </xs:complexType>" &
        "              </xs:element>" &
        "            </xs:sequence>" &
        "          </xs:complexType>" &
        "        </xs:element>" &
        "      </xs:sequence>" &
        "    </xs:complexType>" &
        " <xs:unique name=""Constraint2"">" & vbCrLf &
"              <xs:selector xpath="".//OUTPUTMAPPING"" />" & vbCrLf &
"              <xs:field xpath=""Name"" />" & vbCrLf &
"              </xs:unique>" &
        "  </xs:element>" &
        "</xs:schema>"))
            ' The schema's unique constraint on Name makes the table reject duplicate names, both
            ' when reading and when rows are added below.
            ds.ReadXml(String.Format("{0}OUTPUTMAPPING.XML", DataPath))

            ' Kept as the baseline passed to the backup writer.
            Dim dsInitial As DataSet = ds.Copy()

            'Get mappings from Tables("TemplateMapping").Rows that have Source of CACHEDRESULT
            Dim mappings() = dsFileTemplates.Tables("TemplateMapping").Rows.Cast(Of Object).Select(Function(v) CType(v, DataRow)).Where(Function(v) v("Source").ToString.StartsWith("CACHEDRESULT", System.StringComparison.CurrentCultureIgnoreCase)).Select(Function(v) v).ToArray

            'Process these mappings so that we generate *unique* mapping names for the OUTPUTMAPPINGs table.
            For index = 0 To mappings.Length - 1

                'Mapping["Source"].ToString() = "CACHEDRESULT('CacheDataGridRow', '6', '-1', 'LookupIdentifier')"
                Dim sSourceSplit() = Regex.Split(mappings(index)("Source"), "(CACHEDRESULT\(|,|\))", RegexOptions.IgnoreCase)
                ' Nine parts only arise from exactly three comma-separated arguments, because
                ' Split keeps the captured delimiters. For example,
                ' "CACHEDRESULT(Tbl,LITERAL::Len,-1)" yields "", "CACHEDRESULT(", "Tbl", ",",
                ' "LITERAL::Len", ",", "-1", ")", "". Any other argument count, or a comma inside
                ' an argument, skips the mapping.
                If sSourceSplit.Count = 9 Then
                    ' 0: ""
                    ' 1: "CACHEDRESULT("
                    ' 2: "'CachedDataGridRow'", - can be modified to generate 'more suitable' table names depending on enviornment
                    ' 3: ", "
                    ' 4: "'Length', " - Character Setting for the method
                    ' 5: "'-1', "
                    ' 6: "'LookupIdentifier"
                    ' 7: ")"
                    ' 8: ""
                    Dim sCachedDataGridRowTable = sSourceSplit(2)
                    ' Continuing the example, part 4 gives "Len", and the name below becomes
                    ' "CachedResult_Len". Spaces or quotes around an argument stay in the name.
                    Dim sCacheResultMethod = sSourceSplit(4).Replace("LITERAL::", "") 'This doesn't exist on all type; however it should for any that are converted.

                    Dim sMappingName = String.Format("CachedResult_{0}", sCacheResultMethod)

                    ' Doubled quotes escape the name inside the filter string, e.g. O'Neil becomes
                    ' 'O''Neil'. An existing name means that method is skipped.
                    If ds.Tables("OUTPUTMAPPING").Select(String.Format("Name = '{0}'", sMappingName.Replace("'", "''"))).Count() <= 0 Then
                        'Add the mapping
                        Dim drNewOutputMapping As DataRow
                        drNewOutputMapping = ds.Tables("OUTPUTMAPPING").NewRow
                        drNewOutputMapping.SetField("Name", sMappingName)
                        drNewOutputMapping.SetField("Display", sMappingName)
                        drNewOutputMapping.SetField("Table", "FieldMappingSystemTable")
                        ds.Tables("OUTPUTMAPPING").Rows.Add(drNewOutputMapping)
                        ' The OUTPUTMAPPING_Id key column comes from loading the nested schema and
                        ' is filled when the row is added, so it is read only after Rows.Add.
                        Dim iOUTPUTMAPPING_Id As Integer = drNewOutputMapping("OUTPUTMAPPING_Id")

                        'Need 4 mappings:
                        Dim drNewMapping As DataRow
                        ' The four child rows link back through OUTPUTMAPPING_Id. They map the
                        ' table argument to LookupIdentifier, the method as a literal to
                        ' FieldName, an empty source to MappingValue, and the current time to
                        ' InsertDate.
                        drNewMapping = ds.Tables("Mapping").NewRow
                        drNewMapping.SetField("Source", sCachedDataGridRowTable)
                        drNewMapping.SetField("Destination", "LookupIdentifier")
                        drNewMapping.SetField("OUTPUTMAPPING_Id", iOUTPUTMAPPING_Id)

                        ds.Tables("Mapping").Rows.Add(drNewMapping)

                        drNewMapping = ds.Tables("Mapping").NewRow
                        drNewMapping.SetField("Source", String.Format("LITERAL::{0}", sCacheResultMethod))
                        drNewMapping.SetField("Destination", "FieldName")
                        drNewMapping.SetField("OUTPUTMAPPING_Id", iOUTPUTMAPPING_Id)
                        ds.Tables("Mapping").Rows.Add(drNewMapping)

                        drNewMapping = ds.Tables("Mapping").NewRow
                        drNewMapping.SetField("Source", "")
                        drNewMapping.SetField("Destination", "MappingValue")
                        drNewMapping.SetField("OUTPUTMAPPING_Id", iOUTPUTMAPPING_Id)
                        ds.Tables("Mapping").Rows.Add(drNewMapping)

                        drNewMapping = ds.Tables("Mapping").NewRow
                        drNewMapping.SetField("Source", "SPECIAL::NOW")
                        drNewMapping.SetField("Destination", "InsertDate")
                        drNewMapping.SetField("OUTPUTMAPPING_Id", iOUTPUTMAPPING_Id)
                        ds.Tables("Mapping").Rows.Add(drNewMapping)

                    End If
                End If
            Next

            If Me.sDataPath.ToUpper.StartsWith("HTTP") Then

                Dim oUri As New Uri(Me.sDataPath)
                Dim sHost As String = oUri.Host
                Dim sPort As String = oUri.Port

                Dim sTempFile As String = System.IO.Path.GetTempFileName
                ds.WriteXml(sTempFile)

                Dim cDSF = New BeltaDorFile(sTempFile)
                cDSF.Name = "OutputMapping.xml"

                Dim dsData As New DataSet
                Try

                    dsData.ReadBeltadorEngineXML(sHost, CInt(sPort), "PutFile?File=" & [Global].Functions.SerializeToBase64(cDSF), 0)

                    If dsData.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        ' On remote success dsInitial is renewed; the local branch passes it to
                        ' the backup writer instead.
                        dsInitial = ds.Copy
                    Else
                        MsgBox("Failed to write File Template Dataset: " & dsData.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If

                Catch ex As Exception
                    MsgBox("Failed to write File Template Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try

                Try
                    System.IO.File.Delete(sTempFile)
                Catch ex As Exception

                End Try

            Else

                Try
                    'Write the entire structure to the OUTPUTMAPPINGS.XML file.
                    [Global].Functions.WriteDatasetWithBackup(Me.sDataPath, "OutputMapping.xml", ds, dsInitial)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving File Template Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    Exit Sub
                End Try

            End If

        Catch ex As Exception
            ' Errors from reading, splitting or writing end the method here without any message.
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Dispatches on the selected template type. Only DOCX and DOCM are parsed; XML and any other
    ''' type raise NotImplementedException, which is shown in a message box.
    ''' </summary>
    Private Sub ParseMappingsFromTemplateBtn_Click(sender As Object, e As EventArgs) Handles ParseMappingsFromTemplateBtn.Click

        If cboTemplateType.SelectedItem IsNot Nothing Then

            Try

                Dim iValue As Integer = CType(cboTemplateType.SelectedItem, ComboItem).Value

                Select Case iValue

                    Case BeltadorFileTemplate.FileTemplate.TemplateType.XML
                        Throw New NotImplementedException("Parse Mappings from Template _ XML is not implemented.")
                    Case BeltadorFileTemplate.FileTemplate.TemplateType.DOCX,
                         BeltadorFileTemplate.FileTemplate.TemplateType.DOCM

                        Try
                            ' Errors from the Open XML parse are swallowed here, so a failed parse
                            ' shows nothing and leaves the mappings untouched.
                            Me.ParseMappingsFrom_OpenXML()
                        Catch ex As Exception
                        End Try

                    Case Else
                        Throw New NotImplementedException(String.Format("Parse Mappings from {0} is not implemented.", iValue))
                End Select

            Catch ex As Exception
                MessageBox.Show(String.Format("Failed to parse outputmappings from template: {0}.", ex.Message))
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Collects every %%name%% token in the Word template's main document part and rebuilds the
    ''' selected template's mappings from them.
    ''' </summary>
    Private Sub ParseMappingsFrom_OpenXML()

        Dim sDestinationFile = IO.Path.GetTempFileName()
        Dim sSourceFile As String = ParseDestinationPath(txtTemplateFilePath.Text)
        ' Works on a temp copy, with overwrite because GetTempFileName already created the file,
        ' so the template itself is never opened for writing.
        System.IO.File.Copy(sSourceFile, sDestinationFile, True)

        Dim Template As WordprocessingDocument = WordprocessingDocument.Open(sDestinationFile, True)
        Dim Document As DocumentFormat.OpenXml.Wordprocessing.Document
        Document = Template.MainDocumentPart.Document

        Dim sRegEx = "%%(.*?)%%"
        Dim qText = Document.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.Text)()

        ' Text runs are joined first, so a token split across runs is still found. For example,
        ' "%%Cust" + "Name%% on %%Date%%" gives CustName and Date. The lazy match stops at the
        ' nearest closing %%, and repeated tokens stay in the list.
        Dim foundMatches = Regex.Matches(String.Join("", qText.Select(Function(td) td.Text).ToArray()), sRegEx)
        Dim matchValues = foundMatches.Cast(Of Object).Select(Function(mo) CType(mo, System.Text.RegularExpressions.Match)).Select(Function(mo) mo.Groups(1).Value).ToList

        ' The document is closed before the mappings are rebuilt.
        Template.Dispose()

        UpdateMappings(matchValues)

    End Sub

    ''' <summary>
    ''' Replaces the selected template's mappings with one row per token, in token order. A token
    ''' reuses the values of an old mapping whose DestinationIdentifier equals it; otherwise it gets
    ''' default values. Old mappings whose identifier is absent from the tokens are dropped, and a
    ''' repeated token produces repeated rows.
    ''' </summary>
    Private Sub UpdateMappings(ByVal items As List(Of String))

        ' Suppresses UpdateMapping while the list is rebuilt.
        bFormChanging = True

        'This will wipe out the selected template's mappings and recreate them if any are edited...

        'Select Selected Template ID
        'Database related ID (not necessary for xml data with implicit associations)
        If Me.lvTemplates.SelectedItems.Count = 1 Then

            'Select SelectedTemplate.Id
            Dim drTemplateID = CType(Me.lvTemplates.SelectedItems(0).Tag, DataRow).Item("FileTemplate_Id")

            'Save Existing Template Definitions
            Dim drOriginalTemplateDefinitions = Me.dsFileTemplates.Tables("TemplateMapping").Copy().Rows
            ' The copy keeps the old rows for lookup after this template's rows are removed. Matches
            ' are found in the copy, never in the live table.
            For Each drOld As DataRow In Me.dsFileTemplates.Tables("TemplateMapping").Select("FileTemplate_Id=" & drTemplateID)
                ' Select returns an array, so removing rows from the table while looping over it
                ' is allowed.
                Me.dsFileTemplates.Tables("TemplateMapping").Rows.Remove(drOld)
            Next
            ' The list is emptied to match, since each new row is listed again by SetMapping.
            Me.lvMappings.Items.Clear()


            'For each item, 
            For Each docItem In items

                'Select TemplateMapping is TemplateMapping.FileTemplate_Id = selectedtemplateid AND mapping.destination = docItem
                Dim matchingTemplateItem = From dr As DataRow In drOriginalTemplateDefinitions
                                           Where (dr("FileTemplate_Id").Equals(drTemplateID) AndAlso dr("DestinationIdentifier").Equals(docItem))
                                           Select dr

                Dim oFoundItem As DataRow
                If matchingTemplateItem.Count > 0 Then
                    oFoundItem = Me.dsFileTemplates.Tables("TemplateMapping").NewRow()
                    ' The new row takes every old value, including FileTemplate_Id. When two old
                    ' rows share the identifier, only the first is copied.
                    oFoundItem.ItemArray = CType(matchingTemplateItem(0).ItemArray.Clone, Object())
                Else
                    oFoundItem = dsFileTemplates.Tables("TemplateMapping").NewRow
                    oFoundItem.Item("FileTemplate_Id") = drTemplateID
                    oFoundItem.Item("Source") = docItem
                    oFoundItem.Item("DestinationIdentifier") = docItem
                    oFoundItem.Item("DestinationIndex") = 0
                    oFoundItem.Item("Destination") = docItem
                    oFoundItem.Item("SampleValue") = String.Format("Example {0}", docItem)
                    ' Defaults match those of a new mapping from the menu, with the token as
                    ' source, identifier and destination.
                    oFoundItem.Item("DecimalPlaces") = -1
                    oFoundItem.Item("CanDisable") = False
                    oFoundItem.Item("CanUserOverride") = False
                End If

                dsFileTemplates.Tables("TemplateMapping").Rows.Add(oFoundItem)

                ' The row is already in the table, so SetMapping only adds its list item.
                SetMapping(oFoundItem)

            Next

        End If


        ' Reset even when no template was selected, so later control edits are written again.
        bFormChanging = False
    End Sub


End Class
