' Edits the circuit row selected in lvCircuit by moving values between that DataRow and the detail
' controls. Loading fills and enables the controls, and text or check changes copy the controls
' back into the same row. The shared flag bChangingForm is raised while a row is being loaded, so
' SetDirty does not write half-loaded values back. A circuit rename rewrites matching
' colon-separated Source entries in the output mapping table and saves that data set. Loading also
' reads recipe, cycle and file template definitions from XML under sDataPath to fill the combos
' and the template list.
Imports System.IO
Imports System.Xml
Imports System.Data.SqlClient
Imports AlveZa.[Global]
Imports AlveZa.[Global].Enumerations
Imports System.Text

Partial Public Class AdministrationCircuit
	Inherits Form

	''' <summary>
	''' Keeps the name as it was on entry in the shared tempString, so NameLeave can give
	''' NameChanged both values; it must run before NameLeave, or the comparison uses a stale name.
	''' </summary>
	Private Sub NameEnter()
		tempString = txtName.Text 'just store this
	End Sub
	''' <summary>
	''' Passes the name held since NameEnter and the current text, so the mapping is only rewritten
	''' when the name really differs.
	''' </summary>
	Private Sub NameLeave()

		NameChanged(tempString, txtName.Text) 'call the namechanged function

	End Sub
	''' <summary>
	''' Returns at once when the name is unchanged, so nothing is saved. Otherwise it replaces only
	''' whole colon-separated parts equal to old. For example, with old "C1" and current "C2",
	''' "C1:Temp" becomes "C2:Temp" but "C10:Temp" is left alone.
	''' </summary>
	Private Sub NameChanged(ByVal old As String, ByVal [current] As String)

		If old = [current] Then Exit Sub

		'in this function we need to search the output mapping to replace the circuitname with circuitname in the source column
		txtName.BackColor = SystemColors.Window
		' Counts changed rows, not replaced parts, so a Source of "C1:C1" adds one even though
		' both parts are replaced.
		Dim iCount As Integer = 0
		For Each dr As DataRow In outputData.Tables("Mapping").Rows
			If (DirectCast(dr("Source"), String).Split(CChar(":")).Any(Function(arg) arg = old)) Then
				' Rebuilds the Source by splitting on ":", swapping matching parts and joining
				' again, so the order of parts and their separators is kept.
				dr("Source") = String.Join(":", DirectCast(dr("Source"), String).Split(CChar(":")).Select(Function(arg) If(arg = old, [current], arg)))
				iCount += 1
			End If
		Next
		' The message appears only when at least one row was rewritten.
		If iCount > 0 Then MsgBox(String.Format("Replaced {0} instances of the circuit name.", iCount))
		' The mapping file is written after any real rename, even when no row matched.
		Files.WriteLocalDataSet(Files.OUTPUTMAPPING, outputData)
	End Sub


	''' <summary>
	''' Returns True as soon as one Source has a colon-separated part exactly equal to arg. An empty
	''' arg matches a Source with an empty part, such as "A::B".
	''' </summary>
	Private Function HasOutputMapping(ByVal arg As String)
		For Each dr As DataRow In outputData.Tables("Mapping").Rows
			If DirectCast(dr("Source"), String).Split(CChar(":")).Any(Function(str) str = arg) Then Return True
		Next
		Return False
	End Function

	Private Sub DetectNameInput()
		' Colours the name box only while it has focus and the typed name matches no mapping part,
		' as a hint that output mappings do not use this name.
		If txtName.Focused And Not HasOutputMapping(txtName.Text) Then txtName.BackColor = Color.SandyBrown
	End Sub
	''' <summary>
	''' Copies the whole form into the selected row whenever one of the listed controls changes. The
	''' name is written too, so a duplicate name surfaces here as a ConstraintException.
	''' </summary>
	Private Sub SetDirty(ByVal sender As Object, e As System.EventArgs) Handles SelectSNT.TextChanged, SelectFDW.TextChanged, SelectFDT.TextChanged, txtSerialScanItem.TextChanged, _
	CircuitHistoryFailureTagTB.TextChanged, SelectESNT.TextChanged, CircuitHistoryFailureValueTB.TextChanged, CircuitIDTagTextBox.TextChanged, CircuitHistoryFailureFunctionTB.TextChanged, cbAllowCaptureManualMode.CheckedChanged
		Dim dr As DataRow
		Try
			'Default the name to the original setting. We will catch an exception if there
			'was a name change and it caused a constraint violation.
			txtName.BackColor = SystemColors.Window
			' Skipped while SetCircuitDetails fills the controls; otherwise each loaded value
			' would trigger a write of partly loaded data into the row.
			If Not bChangingForm Then
				' With no selection or several selected items there is no single row to write to.
				If lvCircuit.SelectedItems.Count = 1 Then
					dr = lvCircuit.SelectedItems.Item(0).Tag
					SetCircuitRow(dr)
				End If
			End If


		Catch ex As ConstraintException
			txtName.BackColor = Color.IndianRed
		End Try

	End Sub
	''' <summary>
	''' Name, SkipConditional and SerialScanItem are set without a guard, so their exceptions reach
	''' SetDirty. Each other column sits in its own Try that discards any failure, so one missing or
	''' mistyped column leaves its old value without stopping the rest.
	''' </summary>
	Private Sub SetCircuitRow(ByVal dr As DataRow)
		dr("Name") = txtName.Text
		dr("SkipConditional") = txtSkipConditional.Text
		Try
			dr("StartOn") = cboStartOn.Text
		Catch ex As Exception
		End Try
		' In VB, comparing a string to Nothing with = treats Nothing as "", so an empty or unset
		' box both store "".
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
			' With no selected item the cast yields Nothing and reading Value throws; the
			' exception is swallowed, so the Recipe column keeps its previous value.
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
			dr("CaptureManualCircuits") = cbAllowCaptureManualMode.Checked
		Catch ex As Exception
		End Try
		' Finds the list item whose Tag is this very row object and updates its caption, so a
		' rename shows in the list at once.
		For Each lvi As ListViewItem In lvCircuit.Items
			If lvi.Tag Is dr Then
				If lvi.SubItems(0).Text <> dr("Name") Then
					lvi.SubItems(0).Text = dr("Name")
				End If
				Exit For
			End If
		Next

	End Sub

	''' <summary>
	''' The flag is set before loading and cleared afterwards, even when loading fails, because the
	''' exception is caught inside. A selection of more than one item leaves the controls as they
	''' are.
	''' </summary>
	Private Sub lvCircuit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		bChangingForm = True
		KillTheCombo()
		If lvCircuit.SelectedItems.Count = 1 Then
			Try
				SetCircuitDetails(lvCircuit.SelectedItems(0).Tag)
			Catch ex As Exception
				' Any failure stops the rest of the load at that point, so later controls may
				' still show the previous circuit.
				MsgBox(ex.Message & vbCrLf & ex.StackTrace)
			End Try
		ElseIf lvCircuit.SelectedItems.Count = 0 Then
			DisableCircuitDetails()
		End If
		bChangingForm = False
	End Sub

	''' <summary>
	''' Used when nothing is selected. Besides disabling the editors, it empties lvOutput and
	''' lvPrintLink so no circuit's mappings or print links stay visible.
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
	''' Fills the controls from the row in a fixed order: plain fields first, then the recipe and
	''' cycle combos from their XML files, then the output mappings, print links, spawned circuits
	''' and file templates. Callers must hold bChangingForm, because the assignments raise change
	''' events.
	''' </summary>
	Private Sub SetCircuitDetails(ByVal dr As DataRow)
		Dim dsRecipes As DataSet
		txtName.Enabled = True
		txtName.Text = dr("Name")
		txtSkipConditional.Enabled = True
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
		' Replaces DBNull in the row itself with "", so loading a circuit can modify its row.
		If dr("SerialScanItem") Is DBNull.Value Then dr("SerialScanItem") = ""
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
		' Matches StartOn case-insensitively. If nothing matches, the combo keeps whatever it last
		' had selected.
		For intItemIDX As Integer = 0 To cboStartOn.Items.Count - 1
			If dr("StartOn").ToString.ToUpper = cboStartOn.Items(intItemIDX).ToString.ToUpper Then
				cboStartOn.SelectedIndex = intItemIDX
				Exit For
			End If
		Next
		' These columns are assigned directly. A DBNull in any of them throws, the caller reports
		' it, and the later loading steps are skipped.
		SelectFDT.Text = dr("FinalDataTrigger")
		SelectFDW.Text = dr("FinalDataWriteback")
		SelectSNT.Text = dr("StepNumberTag")
		CircuitIDTagTextBox.Text = dr("CircuitIDTag")
		CircuitHistoryFailureTagTB.Text = dr("FailedToWriteHistoryPromptTag")
		CircuitHistoryFailureValueTB.Text = dr("FailedToWriteHistoryPromptValue")
		CircuitHistoryFailureFunctionTB.Text = dr("FailedToWriteHistoryPromptFunction")
		' The existence checks let rows from tables without these columns load. A null value
		' leaves the control untouched.
		If dr.Table.Columns.Contains("ErrorStepNumberTag") Then
			If Not IsDBNull(dr("ErrorStepnumberTag")) Then
				SelectESNT.Text = dr("ErrorStepNumberTag")
			End If
		End If
		If dr.Table.Columns.Contains("CaptureManualCircuits") Then
			If Not IsDBNull(dr("CaptureManualCircuits")) Then
				cbAllowCaptureManualMode.Checked = CBool(dr("CaptureManualCircuits"))
			End If
		End If

		' The inline schema fixes the table names and types before reading, so the RECIPE table
		' exists and columns are typed even when the file lacks some elements.
		dsRecipes = New DataSet
		dsRecipes.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""RECIPES"">    <xs:complexType>      <xs:sequence>        <xs:element name=""RECIPE"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""ShowToUser"" type=""xs:boolean"" />              <xs:element name=""SourceTable"" type=""xs:string"" />              <xs:element name=""KeyComponentMaster"" minOccurs=""0"" type=""xs:string"" />              <xs:element name=""LookupField"" type=""xs:string"" />              <xs:element name=""XAMLFile"" type=""xs:string"" />              <xs:element name=""TriggerField"" type=""xs:string"" />              <xs:element name=""RequiresRevisionLogs"" minOccurs=""0"" type=""xs:boolean"" />              <xs:element name=""RecipeField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Source"" type=""xs:string"" />                    <xs:element name=""Destination"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
			"            <xs:selector xpath="".//RECIPE"" />" & vbCrLf &
			"            <xs:field xpath=""Name"" />" & vbCrLf &
			"            </xs:unique>  </xs:element></xs:schema>"))

		' For an HTTP data path the file check cannot apply, so ReadXml is given the URL directly.
		' Any failure is silently ignored and cboRecipe is not refilled.
		If System.IO.File.Exists(sDataPath & "Recipe.xml") OrElse sDataPath.ToUpper.StartsWith("HTTP") Then
			Try

				dsRecipes.ReadXml(sDataPath & "Recipe.xml")
				' Select with no filter returns all recipe rows in table order.
				Dim finalRows As DataRow() = dsRecipes.Tables("RECIPE").Select
				' The row's current Recipe value is passed along with the rows.
				FillObjectCombo(cboRecipe, finalRows, dr("Recipe"))
			Catch ex As Exception
			End Try
		End If


		Dim dsCycles As New DataSet()
		dsCycles.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""CYCLES"">    <xs:complexType>      <xs:sequence>        <xs:element name=""CYCLE"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""StringModeTag"" type=""xs:string"" />              <xs:element name=""NumericModeTag"" type=""xs:string"" />              <xs:element name=""BarcodePermissionTag"" type=""xs:string"" />              <xs:element name=""StartCycleIdentity"" type=""xs:string"" />              <xs:element name=""WATCHDOGRULE"" maxOccurs=""unbounded"" minOccurs=""0"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Action"" type=""xs:int"" />                    <xs:element name=""Prompt"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element name=""AUTOSTART"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>             <xs:element name=""BELTADORINFICON"" maxOccurs=""unbounded"" minOccurs=""0"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
			"              <xs:selector xpath="".//CYCLE"" />" & vbCrLf &
			"              <xs:field xpath=""Name"" />" & vbCrLf &
			"              </xs:unique>  </xs:element></xs:schema>"))
		' Unlike recipes, missing or unreadable cycle definitions are reported to the user, though
		' loading still continues.
		If System.IO.File.Exists(sDataPath & "Cycle.xml") OrElse sDataPath.ToUpper.StartsWith("HTTP") Then
			Try
				dsCycles.ReadXml(sDataPath & "Cycle.xml")
				Dim finalRows As DataRow() = dsCycles.Tables("CYCLE").Select()
				FillObjectCombo(cboCycle, finalRows, dr("Cycle"))
			Catch ex As Exception
				MsgBox("Could not load Cycle Definition File for this application, consider doing Cycle configuration before proceeding...", MsgBoxStyle.Information, "Application Initilization")
			End Try
		Else
			MsgBox("No Cycle Definition File exists for this application, consider doing Cycle configuration before proceeding...", MsgBoxStyle.Information, "Application Initilization")
		End If

		' Each of these runs after the combos are filled and relies on the circuit still being the
		' selected list item.
		SetOutputMappings()
		SetPrintLinks()
		SetSpawnedCircuits()
		SetFileTemplates()
	End Sub
	''' <summary>
	''' Sorts every template definition into one of two places. If the circuit already has a
	''' FILETEMPLATE row with the same name, the template is listed in lvTemplate with that row as
	''' Tag. Otherwise it is offered in cboFileTemplates for adding. Circuit rows with no matching
	''' definition are then added in red.
	''' </summary>
	Private Sub SetFileTemplates()
		cboFileTemplates.Items.Clear()
		cboFileTemplates.DisplayMember = "Display"
		cboFileTemplates.ValueMember = "Value"
		lvTemplate.Items.Clear()

		' The data set is rebuilt on every call, so it always reflects the current file.
		dsFileTemplate = New DataSet()
		dsFileTemplate.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>            <xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">               <xs:element name=""BELTADORFILETEMPLATES"">                 <xs:complexType>                   <xs:sequence>                     <xs:element name=""FileTemplate"">                       <xs:complexType>                         <xs:sequence>                           <xs:element name=""TemplateType"" type=""xs:int"" />                           <xs:element name=""TemplateFilePath"" type=""xs:string"" />                           <xs:element name=""Description"" type=""xs:string"" />                           <xs:element name=""TemplateDestinationPath"" type=""xs:string"" />                          <xs:element name=""ReadSchema"" type=""xs:boolean"" />                           <xs:element name=""WriteSchema"" type=""xs:boolean"" />                           <xs:element minOccurs=""0"" name=""WordOutputFormat"" type=""xs:int"" />                           <xs:element minOccurs=""0"" name=""PrinterName"" type=""xs:string"" />                           <xs:element minOccurs=""0"" name=""Printed"" type=""xs:boolean"" />                           <xs:element minOccurs=""0"" name=""PrintConditional"" type=""xs:string"" />                           <xs:element default=""0"" name=""AvailableAsUnitReport"" type=""xs:boolean"" />                           <xs:element name=""TemplateMapping"">                             <xs:complexType>                               <xs:sequence>                                 <xs:element name=""Source"" type=""xs:string"" />                                 <xs:element name=""DestinationIdentifier"" type=""xs:string"" />                                 <xs:element name=""DestinationIndex"" type=""xs:int"" />                                 <xs:element name=""Destination"" type=""xs:string"" />                                 <xs:element name=""SampleValue"" type=""xs:string"" />                                 <xs:element minOccurs=""0"" name=""DecimalPlaces"" type=""xs:int"" />                                 <xs:element default=""0"" name=""CanDisable"" type=""xs:boolean"" />                                 <xs:element default=""0"" name=""CanUserOverride"" type=""xs:boolean"" />                               </xs:sequence>                             </xs:complexType>                           </xs:element>                           <xs:element name=""ChildTableMapping"">                             <xs:complexType>                               <xs:sequence>                                 <xs:element name=""ChildTable"" type=""xs:string"" />                                 <xs:element name=""ChildTableLinkField"" type=""xs:string"" />                                 <xs:element name=""CircuitIDTag"" type=""xs:string"" />                                 <xs:element name=""GraphOptionsFile"" type=""xs:string"" />                                 <xs:element name=""OverrideHeight"" type=""xs:int"" />                                 <xs:element name=""OverrideWidth"" type=""xs:int"" />                                 <xs:element name=""ImageTitle"" type=""xs:string"" />                               </xs:sequence>                             </xs:complexType>                           </xs:element>                         </xs:sequence>                       </xs:complexType>                     </xs:element>                   </xs:sequence>                 </xs:complexType>               </xs:element>             </xs:schema>"))
		' Without the file the FileTemplate table stays empty, the loop does not run and the combo
		' ends up disabled.
		If System.IO.File.Exists(sDataPath & "FileTemplate.xml") Then
			dsFileTemplate.ReadXml(sDataPath & "FileTemplate.xml")
		End If
		For i As Integer = 0 To dsFileTemplate.Tables("FileTemplate").Rows.Count - 1
			Dim bFound As Boolean = False
			' Relies on a selected circuit, which SetCircuitDetails only loads when exactly one
			' item is selected.
			Dim iCircuitID As Integer = CInt(DirectCast(lvCircuit.SelectedItems(0).Tag, DataRow)("CIRCUIT_Id"))
			Dim dra() As DataRow = dsCircuitDataset.Tables("FILETEMPLATE").Select("CIRCUIT_Id=" & iCircuitID.ToString)
			For intCIdx As Integer = 0 To dra.Length - 1
				' Links a circuit's template row to a definition when the row's name equals the
				' definition's Description.
				If dra(intCIdx)("name") = dsFileTemplate.Tables("FileTemplate").Rows(i)("Description") Then
					bFound = True
					lvTemplate.Items.Add(dsFileTemplate.Tables("FileTemplate").Rows(i)("Description")).Tag = dra(intCIdx)
					Exit For
				End If
			Next
			If Not bFound Then
				Dim oci As New ObjectComboItem(CStr(dsFileTemplate.Tables("FileTemplate").Rows(i)("Description")), dsFileTemplate.Tables("FileTemplate").Rows(i)("Description"))
				cboFileTemplates.Items.Add(oci)
			End If
		Next
		' The combo is enabled only when there is at least one template left to add.
		If cboFileTemplates.Items.Count = 0 Then
			cboFileTemplates.Enabled = False
		Else
			cboFileTemplates.Enabled = True
		End If

		If lvCircuit.SelectedItems.Count = 0 Then Return
		Dim intCircuitId As Integer = CInt(DirectCast(lvCircuit.SelectedItems(0).Tag, DataRow)("CIRCUIT_Id"))
		' Second pass over the circuit's own template rows, to find ones whose definition no
		' longer exists.
		For Each drvt As DataRow In dsCircuitDataset.Tables("FILETEMPLATE").Select("CIRCUIT_Id=" & intCircuitId)
			' Single quotes are doubled for the filter syntax. For example, a name of Op's Sheet
			' becomes 'Op''s Sheet', so names with quotes neither break the filter nor match
			' wrongly.
			If dsFileTemplate.Tables("FileTemplate").Select("Description='" & drvt("name").ToString().Replace("'", "''") & "'").Count() = 0 Then
				Dim lvli As ListViewItem = lvTemplate.Items.Add(drvt("name"))
				' Red with light text marks a template the circuit references but the definition
				' file no longer holds. The row stays in Tag, so it can still be selected and
				' removed.
				lvli.BackColor = Color.Red
				lvli.ForeColor = Color.WhiteSmoke
				lvli.Tag = drvt
			End If
		Next
	End Sub

End Class
