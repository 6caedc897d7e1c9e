' Edits the details of whichever circuit is selected in lvCircuit, keeping its DataRow as the list
' item's Tag. Selecting a row fills the detail controls from that row, and every later edit in
' those controls is written straight back to the same row through SetDirty and SetCircuitRow.
' bChangingForm is raised while the controls are being filled, so the change events that filling
' fires do not write half-loaded values back. Renaming a circuit rewrites matching segments in the
' Source column of the output Mapping table and passes outputData to Files.WriteLocalDataSet.
' Loading a circuit also reads recipe, cycle and file-template definitions from XML under
' sDataPath, each against an inline schema, to fill the pick lists.
Option Explicit On
Imports BeltadorGlobal
Imports MeldeNor
Imports LanvoVo
Imports AlveZa.FenbeTro
Imports ZenvaTix
Imports System.ComponentModel
Imports BeltadorLookup.XMLDocument
Imports BeltadorLookup
Imports BeltadorFileTemplate
Imports BeltadorFileTemplate.Components.OutputFormats
Imports BeltadorFileTemplate.Components.Mapping

Imports BeltadorTag
Imports BeltadorManualOperations.Manual
Imports MibeNix.Lexical
Imports CalveVel.Environment
Imports System.Xml
Imports SeldaVex
Imports CytaLio.PLC
Imports MelmeRel
Imports TorveTro

Partial Public Class AdministrationCircuit
    Inherits Form

    ''' <summary>
    ''' Keeps the name as it stood when the box took focus, so Leave can tell whether the user
    ''' changed it. tempString is form-level state, so the pair relies on Enter running before Leave
    ''' on this box.
    ''' </summary>
    Private Sub NameEnter() Handles txtName.Enter
        tempString = txtName.Text
    End Sub
    Private Sub NameLeave() Handles txtName.Leave
        ' Comparing on Leave rather than on TextChanged means the rename spreads through the
        ' mappings once per edit, not once per keystroke.
        NameChanged(tempString, txtName.Text)
    End Sub
    ''' <summary>
    ''' Sources are colon-separated, and only whole segments equal to the old name are replaced. For
    ''' example, with old "C1" and current "C2", "C1:Temp" becomes "C2:Temp", while "C10:Temp" is
    ''' untouched because "C10" is not equal to "C1". The count is of rows changed, so a row holding
    ''' the name twice counts once.
    ''' </summary>
    Private Sub NameChanged(old As String, current As String)
        If old <> current Then
            ' Clears any SandyBrown or IndianRed warning left on the box, since the new name has
            ' now been committed.
            txtName.BackColor = System.Drawing.SystemColors.Window
            Dim replaced As Integer = 0
            For Each dr As DataRow In outputData.Tables("Mapping").Rows
                ' Each Source must hold a String. DirectCast does not convert, so a DBNull in this
                ' column would throw here.
                Dim sourceParts() As String = DirectCast(dr("Source"), String).Split(":")
                If sourceParts.Any(Function(x) x = old) Then
                    dr("Source") = String.Join(":", sourceParts.Select(Function(x) If(x = old, current, x)))
                    replaced += 1
                End If
            Next
            If replaced > 0 Then
                MsgBox(String.Format("Replaced {0} instances of the circuit name.", replaced))
            End If
            ' The mapping data is written whenever the name differs, even when no row contained
            ' the old name.
            Files.WriteLocalDataSet(Files.OUTPUTMAPPING, outputData)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same whole-segment match as NameChanged and stops at the first row that has a
    ''' matching segment. An empty Mapping table gives False, so any name then turns SandyBrown
    ''' while being typed.
    ''' </summary>
    Private Function HasOutputMapping(arg As String)
        For Each dr As DataRow In outputData.Tables("Mapping").Rows
            Dim sourceParts() As String = DirectCast(dr("Source"), String).Split(":")
            If sourceParts.Any(Function(x) x = arg) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The check runs only while the user is typing in the box. Text set from code while a circuit
    ''' is loading never colours it. SandyBrown marks a name that no output mapping refers to.
    ''' SetDirty calls it after resetting the colour.
    ''' </summary>
    Private Sub DetectNameInput()
        If txtName.Focused AndAlso Not HasOutputMapping(txtName.Text) Then
            txtName.BackColor = Color.SandyBrown
        End If
    End Sub

    ''' <summary>
    ''' One handler serves every editable detail control. The colour is reset first and
    ''' DetectNameInput may then set SandyBrown, so a warning lasts only until the next change. The
    ''' row is written only when bChangingForm is False, which rules out the fill done on selection,
    ''' and only when exactly one circuit is selected.
    ''' </summary>
    Private Sub SetDirty(sender As Object, e As EventArgs) Handles txtName.TextChanged, cboStartOn.SelectedIndexChanged, cboRecipe.SelectedIndexChanged, cboCycle.SelectedIndexChanged, txtSkipConditional.TextChanged,
        SelectSNT.TextChanged, SelectFDW.TextChanged, SelectFDT.TextChanged, txtSerialScanItem.TextChanged, CircuitHistoryFailureTagTB.TextChanged, SelectESNT.TextChanged, CircuitHistoryFailureValueTB.TextChanged, CircuitIDTagTextBox.TextChanged, CircuitHistoryFailureFunctionTB.TextChanged, cbAllowCaptureManualMode.CheckedChanged
        Try
            txtName.BackColor = System.Drawing.SystemColors.Window
            DetectNameInput()
            If bChangingForm = False AndAlso lvCircuit.SelectedItems.Count = 1 Then
                Dim drCircuit As DataRow = lvCircuit.SelectedItems(0).Tag
                SetCircuitRow(drCircuit)
            End If
        Catch ex As ConstraintException
            ' Reached when a value written to the row breaks one of the circuit table's
            ' constraints. Name, SkipConditional and SerialScanItem are assigned outside any Try,
            ' so a failure on one of them skips every later assignment and the list caption
            ' refresh.
            txtName.BackColor = Color.IndianRed
        End Try
    End Sub

    ''' <summary>
    ''' Copies every detail control into the row. Each assignment after SerialScanItem has its own
    ''' Try, so a value the row rejects leaves that column as it was while the rest are still
    ''' written. Such values include a missing column, an empty combo or a failed conversion.
    ''' </summary>
    Private Sub SetCircuitRow(dr As DataRow)
        dr("Name") = txtName.Text
        dr("SkipConditional") = txtSkipConditional.Text

        Try
            dr("StartOn") = cboStartOn.Text
        Catch ex As Exception
        End Try
        ' VB treats an empty string as equal to Nothing, so an empty box stores "" here rather
        ' than a null.
        dr("SerialScanItem") = If(txtSerialScanItem.Text = Nothing, "", txtSerialScanItem.Text)
        Try
            dr("FinalDataTrigger") = SelectFDT.Text
        Catch ex As Exception
        End Try
        Try
            dr("FinalDataWriteback") = SelectFDW.Text
        Catch ex As Exception
        End Try
        Try
            dr("StepNumberTag") = SelectSNT.Text
        Catch ex As Exception
        End Try
        Try
            dr("ErrorStepNumberTag") = SelectESNT.Text
        Catch ex As Exception
        End Try
        Try
            ' With no recipe selected, SelectedItem is Nothing and .Value throws. The Catch then
            ' keeps the Recipe value the row already had; the cycle assignment below behaves the
            ' same way.
            dr("Recipe") = CType(cboRecipe.SelectedItem, ObjectComboItem).Value
        Catch ex As Exception
        End Try
        Try
            dr("Cycle") = CType(cboCycle.SelectedItem, ObjectComboItem).Value
        Catch ex As Exception
        End Try
        Try
            dr("CircuitIDTag") = CircuitIDTagTextBox.Text
        Catch ex As Exception
        End Try
        Try
            dr("FailedToWriteHistoryPromptTag") = CircuitHistoryFailureTagTB.Text
        Catch ex As Exception
        End Try
        Try
            dr("FailedToWriteHistoryPromptValue") = CircuitHistoryFailureValueTB.Text
        Catch ex As Exception
        End Try
        Try
            dr("FailedToWriteHistoryPromptFunction") = CircuitHistoryFailureFunctionTB.Text
        Catch ex As Exception
        End Try
        Try
            ' The Try also covers tables that lack this column, which SetCircuitDetails allows for
            ' by checking Contains before reading it.
            dr("CaptureManualCircuits") = cbAllowCaptureManualMode.Checked
        Catch ex As Exception

        End Try

        ' The item is found by reference equality of its Tag rather than by caption, because the
        ' caption is the old name that may just have changed.
        For Each lvi As ListViewItem In lvCircuit.Items
            If lvi.Tag Is dr Then
                If lvi.SubItems(0).Text <> dr("Name") Then
                    lvi.SubItems(0).Text = CStr(dr("Name"))
                End If
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' bChangingForm stays True for the whole fill, so the TextChanged and SelectedIndexChanged
    ''' events raised by setting control values do not reach SetCircuitRow. Any exception from
    ''' SetCircuitDetails is shown and swallowed, so the flag is still reset afterwards. With more
    ''' than one circuit selected, the controls keep whatever they last showed.
    ''' </summary>
    Private Sub lvCircuit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvCircuit.SelectedIndexChanged
        bChangingForm = True
        KillTheCombo()

        If lvCircuit.SelectedItems.Count = 1 Then
            Try
                Dim dr As DataRow = lvCircuit.SelectedItems(0).Tag
                SetCircuitDetails(dr)
            Catch ex As Exception
                MsgBox(ex.Message & ControlChars.NewLine & ex.StackTrace)
            End Try
        ElseIf lvCircuit.SelectedItems.Count = 0 Then
            DisableCircuitDetails()
        End If
        bChangingForm = False
    End Sub

    ''' <summary>
    ''' Only lvOutput and lvPrintLink are emptied. The other controls keep the last circuit's values
    ''' while disabled, and SetCircuitDetails overwrites them on the next selection.
    ''' </summary>
    Private Sub DisableCircuitDetails()
        KillTheCombo()

        txtName.Enabled = False
        SelectFDW.Enabled = False
        SelectSNT.Enabled = False
        SelectFDT.Enabled = False
        FDWBTN.Enabled = False
        FDTBTN.Enabled = False
        SNTBTN.Enabled = False
        cboRecipe.Enabled = False
        cboStartOn.Enabled = False
        cboCycle.Enabled = False
        txtSerialScanItem.Enabled = False
        cboOutputMappings.Enabled = False
        cboFileTemplates.Enabled = False

        lvOutput.Items.Clear()
        lvOutput.Enabled = False

        cmdAddMapping.Enabled = False
        cmdDeleteMapping.Enabled = False

        cboSpawn.Enabled = False
        cmdAddSpawn.Enabled = False
        lvSpawn.Enabled = False
        cmdRemoveSpawn.Enabled = False

        lvPrintLink.Enabled = False
        lvPrintLink.Items.Clear()
        cmdAddPrintLink.Enabled = False
        cmdDeletePrintLink.Enabled = False

        txtSkipConditional.Enabled = False

        lvTemplate.Enabled = False
        cmdDeleteTemplate.Enabled = False
        cmdAddTemplate.Enabled = False
    End Sub

    ''' <summary>
    ''' Fills the detail controls from one circuit row. Plain fields are filled first, then the
    ''' recipe and cycle combos from their XML files, then the mapping, print-link, spawn and
    ''' template lists. It is called with bChangingForm True, so none of these assignments is
    ''' written back to the row.
    ''' </summary>
    Private Sub SetCircuitDetails(dr As DataRow)
        txtName.Enabled = True

        txtName.Text = dr("Name")
        txtSkipConditional.Enabled = True
        ' A DBNull SkipConditional is shown as an empty box.
        txtSkipConditional.Text = If(dr("SkipConditional") Is DBNull.Value, "", dr("SkipConditional"))

        SelectFDW.Enabled = True
        SelectSNT.Enabled = True
        SelectFDT.Enabled = True
        FDWBTN.Enabled = True
        FDTBTN.Enabled = True
        SNTBTN.Enabled = True
        cboRecipe.Enabled = True
        cboStartOn.Enabled = True
        CircuitIDTagTextBox.Enabled = True
        CircuitHistoryFailureTagTB.Enabled = True
        CircuitHistoryFailureValueTB.Enabled = True
        CircuitHistoryFailureFunctionTB.Enabled = True
        txtSerialScanItem.Enabled = True
        txtSerialScanItem.Text = If(dr("SerialScanItem") Is DBNull.Value, "", dr("SerialScanItem"))
        ' Unlike SkipConditional, a DBNull SerialScanItem is also replaced with "" in the row
        ' itself, so simply viewing the circuit changes its data.
        If dr("SerialScanItem") Is DBNull.Value Then
            dr("SerialScanItem") = ""
        End If

        cboCycle.Enabled = True
        cboOutputMappings.Enabled = True
        cboFileTemplates.Enabled = True

        cmdAddMapping.Enabled = True
        cmdDeleteMapping.Enabled = True

        cboSpawn.Enabled = True
        cmdAddSpawn.Enabled = True
        lvSpawn.Enabled = True
        cmdRemoveSpawn.Enabled = True

        lvPrintLink.Enabled = True
        cmdAddPrintLink.Enabled = True
        cmdDeletePrintLink.Enabled = True

        lvOutput.Enabled = True

        cmdDeleteTemplate.Enabled = True
        cmdAddTemplate.Enabled = True
        lvTemplate.Enabled = True
        ' StartOn is matched against the combo items without regard to case. If nothing matches,
        ' SelectedIndex is left alone, so the previous circuit's choice stays on screen.
        For n As Integer = 0 To cboStartOn.Items.Count - 1
            If dr("StartOn").ToString.ToUpper = cboStartOn.Items(n).ToString.ToUpper Then
                cboStartOn.SelectedIndex = n
                Exit For
            End If
        Next

        ' These columns are read without a DBNull check, so they must hold values. A DBNull cannot
        ' convert to String and would throw out to the MsgBox in lvCircuit_SelectedIndexChanged,
        ' leaving the rest of the form unfilled.
        SelectFDT.Text = dr("FinalDataTrigger")
        SelectFDW.Text = dr("FinalDataWriteback")
        SelectSNT.Text = dr("StepNumberTag")
        CircuitIDTagTextBox.Text = dr("CircuitIDTag")
        CircuitHistoryFailureTagTB.Text = dr("FailedToWriteHistoryPromptTag")
        CircuitHistoryFailureValueTB.Text = dr("FailedToWriteHistoryPromptValue")
        CircuitHistoryFailureFunctionTB.Text = dr("FailedToWriteHistoryPromptFunction")
        ' These two columns are read only when the table has them and the value is not null.
        ' Otherwise SelectESNT and cbAllowCaptureManualMode keep the previous circuit's values.
        ' The DataRow column lookup ignores case, so "ErrorStepnumberTag" finds the same column.
        If dr.Table.Columns.Contains("ErrorStepNumberTag") Then
            If Not IsDBNull(dr("ErrorStepnumberTag")) Then
                SelectESNT.Text = dr("ErrorStepNumberTag")
            End If
        End If

        If dr.Table.Columns.Contains("CaptureManualCircuits") Then
            If Not IsDBNull(dr("CaptureManualCircuits")) Then
                cbAllowCaptureManualMode.Checked = dr("CaptureManualCircuits")
            End If
        End If

        ' The schema is loaded before the file so that column types apply and the unique
        ' constraint on RECIPE Name is enforced. A file with a repeated recipe name makes ReadXml
        ' throw. The recipe combo is then left with no selection, without any message.
        Dim dsRecipe As DataSet = New DataSet
        dsRecipe.ReadXmlSchema(New IO.StringReader(
            "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""RECIPES"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""RECIPE"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""Display"" type=""xs:string"" />" &
            "              <xs:element name=""ShowToUser"" type=""xs:boolean"" />" &
            "              <xs:element name=""SourceTable"" type=""xs:string"" />" &
            "              <xs:element name=""KeyComponentMaster"" minOccurs=""0"" type=""xs:string"" />" &
            "              <xs:element name=""LookupField"" type=""xs:string"" />" &
            "              <xs:element name=""XAMLFile"" type=""xs:string"" />" &
            "              <xs:element name=""TriggerField"" type=""xs:string"" />" &
            "              <xs:element name=""RequiresRevisionLogs"" minOccurs=""0"" type=""xs:boolean"" />" &
            "              <xs:element name=""RecipeField"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Source"" type=""xs:string"" />" &
            "                    <xs:element name=""Destination"" type=""xs:string"" />" &
            "                    <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
            "            <xs:selector xpath="".//RECIPE"" />" & vbCrLf &
            "            <xs:field xpath=""Name"" />" & vbCrLf &
            "            </xs:unique>  </xs:element></xs:schema>"))
        ' File.Exists cannot test a URL, so an sDataPath starting with HTTP goes straight to
        ' ReadXml, which also accepts URLs. When neither applies, the recipe combo is not refilled
        ' and no message is shown.
        If System.IO.File.Exists(sDataPath & "Recipe.xml") OrElse sDataPath.ToUpper.StartsWith("HTTP") Then
            Try
                dsRecipe.ReadXml(sDataPath & "Recipe.xml")
                Dim recipes() As DataRow = dsRecipe.Tables("RECIPE").Select
                ' FillObjectCombo receives all RECIPE rows together with the circuit's stored
                ' Recipe value.
                FillObjectCombo(cboRecipe, recipes, dr("Recipe"))
            Catch ex As Exception
                cboRecipe.SelectedIndex = -1
            End Try
        End If

        Dim dsCycle As DataSet = New DataSet
        ' As with recipes, the schema declares a unique constraint on CYCLE Name, so repeated
        ' cycle names make ReadXml throw.
        dsCycle.ReadXmlSchema(New IO.StringReader(
            "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""CYCLES"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""CYCLE"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""StringModeTag"" type=""xs:string"" />" &
            "              <xs:element name=""NumericModeTag"" type=""xs:string"" />" &
            "              <xs:element name=""BarcodePermissionTag"" type=""xs:string"" />" &
            "              <xs:element name=""StartCycleIdentity"" type=""xs:string"" />" &
            "              <xs:element name=""WATCHDOGRULE"" maxOccurs=""unbounded"" minOccurs=""0"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                    <xs:element name=""Action"" type=""xs:int"" />" &
            "                    <xs:element name=""Prompt"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "              <xs:element name=""AUTOSTART"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "             <xs:element name=""BELTADORINFICON"" maxOccurs=""unbounded"" minOccurs=""0"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
            "              <xs:selector xpath="".//CYCLE"" />" & vbCrLf &
            "              <xs:field xpath=""Name"" />" & vbCrLf &
            "              </xs:unique>  </xs:element></xs:schema>"))
        ' Unlike recipes, a missing or unreadable cycle file raises an information box, and it
        ' does so every time a circuit is selected.
        If System.IO.File.Exists(sDataPath & "Cycle.xml") OrElse sDataPath.ToUpper.StartsWith("HTTP") Then
            Try
                dsCycle.ReadXml(sDataPath & "Cycle.xml")
                Dim cycles() As DataRow = dsCycle.Tables("CYCLE").Select
                FillObjectCombo(cboCycle, cycles, dr("Cycle"))
            Catch ex As Exception
                MsgBox("Could not load Cycle Definition File for this application, consider doing Cycle configuration before proceeding...",
                       MsgBoxStyle.Information, "Application Initilization")
            End Try
        Else
            MsgBox("No Cycle Definition File exists for this application, consider doing Cycle configuration before proceeding...",
                   MsgBoxStyle.Information, "Application Initilization")
        End If

        ' These fills run after the combos are loaded. SetFileTemplates reads
        ' lvCircuit.SelectedItems(0), so a circuit must still be selected at this point.
        SetOutputMappings()
        SetPrintLinks()
        SetSpawnedCircuits()
        SetFileTemplates()
    End Sub

    ''' <summary>
    ''' Splits the templates defined in FileTemplate.xml between the selected circuit's linked
    ''' templates and the rest. A template counts as linked when one of the circuit's FILETEMPLATE
    ''' rows has a name equal to the template's Description. Linked ones go into lvTemplate with the
    ''' link row as Tag, and the rest are offered in cboFileTemplates.
    ''' </summary>
    Private Sub SetFileTemplates()
        cboFileTemplates.Items.Clear()
        cboFileTemplates.DisplayMember = "Display"
        cboFileTemplates.ValueMember = "Value"
        lvTemplate.Items.Clear()
        ' dsFileTemplate is a form field and is rebuilt on every call, so it always reflects the
        ' file as last read.
        dsFileTemplate = New DataSet
        dsFileTemplate.ReadXmlSchema(New IO.StringReader(
            "<?xml version=""1.0"" encoding=""utf-8""?>            <xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "               <xs:element name=""BELTADORFILETEMPLATES"">" &
            "                 <xs:complexType>" &
            "                   <xs:sequence>" &
            "                     <xs:element name=""FileTemplate"">" &
            "                       <xs:complexType>" &
            "                         <xs:sequence>" &
            "                           <xs:element name=""TemplateType"" type=""xs:int"" />" &
            "                           <xs:element name=""TemplateFilePath"" type=""xs:string"" />" &
            "                           <xs:element name=""Description"" type=""xs:string"" />" &
            "                           <xs:element name=""TemplateDestinationPath"" type=""xs:string"" />" &
            "                          <xs:element name=""ReadSchema"" type=""xs:boolean"" />" &
            "                           <xs:element name=""WriteSchema"" type=""xs:boolean"" />" &
            "                           <xs:element minOccurs=""0"" name=""WordOutputFormat"" type=""xs:int"" />" &
            "                           <xs:element minOccurs=""0"" name=""PrinterName"" type=""xs:string"" />" &
            "                           <xs:element minOccurs=""0"" name=""Printed"" type=""xs:boolean"" />" &
            "                           <xs:element minOccurs=""0"" name=""PrintConditional"" type=""xs:string"" />" &
            "                           <xs:element default=""0"" name=""AvailableAsUnitReport"" type=""xs:boolean"" />" &
            "                           <xs:element name=""TemplateMapping"">" &
            "                             <xs:complexType>" &
            "                               <xs:sequence>" &
            "                                 <xs:element name=""Source"" type=""xs:string"" />" &
            "                                 <xs:element name=""DestinationIdentifier"" type=""xs:string"" />" &
            "                                 <xs:element name=""DestinationIndex"" type=""xs:int"" />" &
            "                                 <xs:element name=""Destination"" type=""xs:string"" />" &
            "                                 <xs:element name=""SampleValue"" type=""xs:string"" />" &
            "                                 <xs:element minOccurs=""0"" name=""DecimalPlaces"" type=""xs:int"" />" &
            "                                 <xs:element default=""0"" name=""CanDisable"" type=""xs:boolean"" />" &
            "                                 <xs:element default=""0"" name=""CanUserOverride"" type=""xs:boolean"" />" &
            "                               </xs:sequence>" &
            "                             </xs:complexType>" &
            "                           </xs:element>" &
            "                           <xs:element name=""ChildTableMapping"">" &
            "                             <xs:complexType>" &
            "                               <xs:sequence>" &
            "                                 <xs:element name=""ChildTable"" type=""xs:string"" />" &
            "                                 <xs:element name=""ChildTableLinkField"" type=""xs:string"" />" &
            "                                 <xs:element name=""CircuitIDTag"" type=""xs:string"" />" &
            "                                 <xs:element name=""GraphOptionsFile"" type=""xs:string"" />" &
            "                                 <xs:element name=""OverrideHeight"" type=""xs:int"" />" &
            "                                 <xs:element name=""OverrideWidth"" type=""xs:int"" />" &
            "                                 <xs:element name=""ImageTitle"" type=""xs:string"" />" &
            "                               </xs:sequence>" &
            "                             </xs:complexType>" &
            "                           </xs:element>" &
            "                         </xs:sequence>" &
            "                       </xs:complexType>" &
            "                     </xs:element>" &
            "                   </xs:sequence>" &
            "                 </xs:complexType>" &
            "               </xs:element>" &
            "             </xs:schema>"))
        ' When no file is read, the FileTemplate table exists from the schema but is empty, so the
        ' loop below does nothing and the combo ends up disabled.
        If System.IO.File.Exists(sDataPath & "FileTemplate.xml") OrElse sDataPath.ToUpper.StartsWith("HTTP") Then
            dsFileTemplate.ReadXml(sDataPath & "FileTemplate.xml")
        End If
        For x As Integer = 0 To dsFileTemplate.Tables("FileTemplate").Rows.Count - 1
            Dim found As Boolean = False
            ' The link rows are filtered by the selected circuit's id; for circuit 7 the filter is
            ' "CIRCUIT_Id=7". The query is repeated for each template definition.
            Dim circuitId As Integer = CType(lvCircuit.SelectedItems(0).Tag, DataRow)("CIRCUIT_Id")
            Dim fileTemplate() As DataRow = dsCircuitDataset.Tables("FILETEMPLATE").Select("CIRCUIT_Id=" & circuitId.ToString)
            For i As Integer = 0 To fileTemplate.Length - 1
                ' Only the first link row with a matching name is listed. A template whose
                ' Description matches none of them is offered in the combo instead.
                If fileTemplate(i)("name") = dsFileTemplate.Tables("FileTemplate").Rows(x)("Description") Then
                    found = True
                    lvTemplate.Items.Add(dsFileTemplate.Tables("FileTemplate").Rows(x)("Description")).Tag = fileTemplate(i)
                    Exit For
                End If
            Next i

            If found = False Then
                Dim ci As New ObjectComboItem(dsFileTemplate.Tables("FileTemplate").Rows(x)("Description"), dsFileTemplate.Tables("FileTemplate").Rows(x)("Description"))
                cboFileTemplates.Items.Add(ci)
            End If
        Next x
        ' The combo is enabled only when at least one template is still unlinked.
        If cboFileTemplates.Items.Count = 0 Then
            cboFileTemplates.Enabled = False
        Else
            cboFileTemplates.Enabled = True
        End If
        ' A second pass lists link rows whose name matches no template Description, in WhiteSmoke
        ' on red, so links to templates that have left the file stay visible and selectable.
        ' Single quotes are doubled for the DataTable filter literal; for example, Pump's Report
        ' becomes 'Pump''s Report'.
        If Not lvCircuit.SelectedItems.Count = 0 Then
            Dim circuitId As Integer = CType(lvCircuit.SelectedItems(0).Tag, DataRow)("CIRCUIT_Id")
            Dim fileTemplate() As DataRow = dsCircuitDataset.Tables("FILETEMPLATE").Select("CIRCUIT_Id=" & circuitId)
            For Each ft As DataRow In fileTemplate
                If dsFileTemplate.Tables("FileTemplate").Select("Description='" & ft("name").ToString.Replace("'", "''") & "'").Count = 0 Then
                    With lvTemplate.Items.Add(ft("name"))
                        .BackColor = Color.Red
                        .ForeColor = Color.WhiteSmoke
                        .Tag = ft
                    End With
                End If
            Next
        End If

    End Sub
End Class
