Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization

Public Class AdministrationCalibration
    ''' <summary>
    ''' Directory prefix joined to file names by plain concatenation, so it must be empty or end
    ''' with a path separator. It must be set before the form loads, since Load reads from it.
    ''' </summary>
    Public DataPath = ""
    Public ToolConfigurations As New List(Of ToolConfiguration)
    Private dsIDLookups As DataSet

    ' Keeps track of the tile that's selected
    Private Property LastSelected As MeldeNor.HMI.MatteTile

    Private WithEvents _picker As New AdministrationUniversalTagPicker
    ''' <summary>
    ''' Position of the last tag picker button pressed, from Button1 to Button7.
    ''' TagPickerSelectionMade reads it when the picker answers.
    ''' </summary>
    Private buttonIndex = 0

    ''' <summary>
    ''' While this is True, text and combo changes come from code rather than the user. In that case
    ''' Tag_TextChanged and FlowUnitCombo_SelectedIndexChanged do not write back to the selected
    ''' tool and do not set hasUnsavedChanges. Any code that fills the fields must set it True
    ''' before and False after.
    ''' </summary>
    Private isNotUserInput = False


    Private ReadOnly numericRegex As New Regex("^[0-9]*$") ' Regex to allow only numbers
    ' Unsaved Changes Tracker
    Private hasUnsavedChanges As Boolean = False
    ''' <summary>
    ''' Set only at the end of Load; FormClosing prompts only once it is True.
    ''' </summary>
    Private isFormFullyLoaded As Boolean = False ' Flag to track if the form is fully loaded


    Private Sub AdministrationCalibration_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' We'll use this pattern for things like lookups that have fixed values
        ' Populate the Lookup DataSet Object
        dsIDLookups = New DataSet
        ' A failure reading the schema or the lookup file leaves no lookups, so the import menu
        ' gets no items, and Load goes on to read the tools and add the handlers.
        Try
            ' Read the empty schema of the lookup file
            dsIDLookups.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-16""?>" &
  "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
  "  <xs:element name=""ROOT"">" &
  "    <xs:complexType>" &
  "      <xs:sequence>" &
  "        <xs:element name=""LOOKUPLIST"">" &
  "          <xs:complexType>" &
  "            <xs:sequence>" &
  "              <xs:element name=""UNKNOWNSTATE"">" &
  "                <xs:complexType>" &
  "                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />" &
  "                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />" &
  "                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />" &
  "                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />" &
  "                </xs:complexType>" &
  "              </xs:element>" &
  "              <xs:element name=""SOURCE"">" &
  "                <xs:complexType>" &
  "                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />" &
  "                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />" &
  "                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />" &
  "                </xs:complexType>" &
  "              </xs:element>" &
  "              <xs:element maxOccurs=""unbounded"" name=""ITEM"">" &
  "                <xs:complexType>" &
  "                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />" &
  "                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />" &
  "                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />" &
  "                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />" &
  "                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />" &
  "                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />" &
  "                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />" &
  "                </xs:complexType>" &
  "              </xs:element>" &
  "            </xs:sequence>" &
  "            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />" &
  "          </xs:complexType>" &
  "        </xs:element>" &
  "      </xs:sequence>" &
  "    </xs:complexType>" &
  "  </xs:element>" &
"</xs:schema>"))
            ' Read in the Data from the existing data
            If File.Exists(DataPath & "IDLookups.xml") Then dsIDLookups.ReadXml(DataPath & "IDLookups.xml")

        Catch ex As Exception
            ' If the lookups can't be read, continue without them
            dsIDLookups = Nothing
        End Try

        ' Now create a menu of items for all available lookups
        If dsIDLookups IsNot Nothing Then
            ' One menu item per lookup list, in row order, which Import_Click relies on. If
            ' IDLookups.xml is missing, the tables still exist from the schema but are empty, so
            ' the menu has no items.
            For i = 0 To dsIDLookups.Tables("LOOKUPLIST").Rows.Count - 1
                Dim LookupDescription = dsIDLookups.Tables("LOOKUPLIST").Rows.Item(i)("description").ToString
                ImportToolsToolStripMenuItem.DropDownItems.Add(LookupDescription, Nothing, New EventHandler(AddressOf Import_Click))
            Next
        End If
        ' Populate - either from existing file or brand new file

        Dim filePath As Object = DataPath + "FluidCalibration.xml"
        If File.Exists(filePath) Then
            ' If reading or deserializing fails, the error is shown and the form closes, so the
            ' existing file is not replaced by an empty list.
            Try
                Dim xmlSerializer As New XmlSerializer(GetType(List(Of ToolConfiguration)))

                ' Open StreamReader to read the existing file
                Using reader As TextReader = New StringReader(File.ReadAllText(filePath))
                    ' Deserialize the existing data into the ToolConfigurations list
                    ToolConfigurations = CType(xmlSerializer.Deserialize(reader), List(Of ToolConfiguration))
                End Using
            Catch ex As Exception
                ' Handle any exceptions that occur during the loading process
                MessageBox.Show("Error loading file: " & ex.Message, "Load Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
                Exit Sub
            End Try
        End If

        PopulateFlowUnitCombo()
        ' These three handlers are attached here rather than with Handles. Adding a Handles clause
        ' as well would make them run twice.
        AddHandler FlowUnitCombo.SelectedIndexChanged, AddressOf FlowUnitCombo_SelectedIndexChanged
        AddHandler ToolNumberBox.KeyPress, AddressOf ToolNumberBox_KeyPress
        AddHandler AddNewToolToolStripMenuItem.Click, AddressOf AddNewToolToolStripMenuItem_Click


        ' Add tiles to the panel
        If ToolConfigurations IsNot Nothing Then
            For Each toolConfig In ToolConfigurations
                AddToolTile(toolConfig)
            Next

            ' Selecting the first tile fills the fields under isNotUserInput, so opening the form
            ' does not set hasUnsavedChanges. Focus raises GotFocus, which runs Tile_Click again
            ' for the same tile.
            If ToolsPanel.Controls.Count > 0 Then
                ' Simulate a click on the first tile
                Tile_Click(ToolsPanel.Controls(0), Nothing)
                ToolsPanel.Controls(0).Focus()
            Else
                ' Initialize fields to empty strings
                ClearToolDetails()
                ' With no tool selected the fields stay disabled, so the user cannot type while
                ' LastSelected is Nothing.
                EnableInputFields(False)
            End If
        Else
            ' Initialize fields to empty strings
            ClearToolDetails()
            EnableInputFields(False)
        End If

        ' Mark the form as fully loaded
        isFormFullyLoaded = True

        UpdateShowInOutputViewMenuItem()

    End Sub

    Private Sub AdministrationCalibration_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only prompt if the form is fully loaded and there are unsaved changes
        If isFormFullyLoaded AndAlso hasUnsavedChanges Then
            Dim result As DialogResult = MessageBox.Show("You have unsaved changes. Do you want to save before closing?",
                                                     "Unsaved Changes",
                                                     MessageBoxButtons.YesNoCancel,
                                                     MessageBoxIcon.Question)
            If result = DialogResult.Yes Then
                ' On Yes, a failed save cancels the close so the edits are kept. SaveConfiguration
                ' has already shown the error.
                If Not SaveConfiguration() Then
                    e.Cancel = True ' Cancel the closing of the form if saving fails
                    Return
                End If
            ElseIf result = DialogResult.Cancel Then
                e.Cancel = True ' Cancel the closing of the form
                Return
            ElseIf result = DialogResult.No Then
                ' Proceed with form close without saving
                hasUnsavedChanges = False
            End If
        End If
    End Sub


    Private Sub PopulateFlowUnitCombo()
        FlowUnitCombo.Items.Clear()
        FlowUnitCombo.Items.Add("Ounces")
        FlowUnitCombo.Items.Add("Grams")
        FlowUnitCombo.Items.Add("Pounds")
        FlowUnitCombo.Items.Add("Liters")
        FlowUnitCombo.Items.Add("Gallons")
    End Sub


    Private Sub Tile_Click(sender As Object, e As EventArgs)
        If TypeOf sender Is MeldeNor.HMI.MatteTile Then
            Dim tile = CType(sender, MeldeNor.HMI.MatteTile)

            ' Change from the original color...
            If Not LastSelected Is Nothing Then
                LastSelected.OutlineColor = Color.CornflowerBlue
                LastSelected.Invalidate()
            End If

            ' The selected tile is marked by a darker outline, and the previous one goes back to
            ' the plain colour.
            tile.OutlineColor = Color.CornflowerBlue.Darken(0.35F)
            LastSelected = tile


            ' We'll look up the complex ToolInfo object in the tag
            Dim original = CType(tile.Tag, ToolConfiguration)

            SetToolDetails(original)
        End If
    End Sub

    Private Sub SetToolDetails(tool As ToolConfiguration)
        ' Populate the fields with tool information here
        Me.isNotUserInput = True
        Me.ToolNumberBox.Text = tool.Number
        Me.ToolDescription.Text = tool.Description
        Me.TypeBox.Text = tool.TypeTag
        Me.RequestedBox.Text = tool.RequestedTag
        Me.MeasuredBox.Text = tool.MeasuredTag
        Me.KFactorTagBox.Text = tool.KFactorTag
        Me.DisplayedBox.Text = tool.DisplayedTag
        Me.RecipeBox.Text = tool.RecipeFieldTag
        Me.OutputBox.Text = tool.OutputFieldTag
        ' A unit that is not one of the five combo items still shows as text, but no item is
        ' selected.
        Me.FlowUnitCombo.Text = tool.Unit

        Me.isNotUserInput = False


        ' Enable the Design Elements
        Me.EnableInputFields(True)
    End Sub

    Private Sub EnableInputFields(enabled As Boolean)
        ToolNumberBox.Enabled = enabled
        ToolDescription.Enabled = enabled
        TypeBox.Enabled = enabled
        RequestedBox.Enabled = enabled
        MeasuredBox.Enabled = enabled
        KFactorTagBox.Enabled = enabled
        DisplayedBox.Enabled = enabled
        RecipeBox.Enabled = enabled
        OutputBox.Enabled = enabled
        FlowUnitCombo.Enabled = enabled

        Button1.Enabled = enabled ' Type
        Button2.Enabled = enabled ' Requested
        Button3.Enabled = enabled ' Measured
        Button4.Enabled = enabled ' Displayed
        Button5.Enabled = enabled ' Recipe
        Button6.Enabled = enabled ' Output
        Button7.Enabled = enabled ' KFactor

        Button8.Enabled = enabled
        Button9.Enabled = enabled
        Button10.Enabled = enabled
        Button11.Enabled = enabled
        Button12.Enabled = enabled
        Button13.Enabled = enabled
        Button14.Enabled = enabled
        Button15.Enabled = enabled


    End Sub

    Private Sub Import_Click(sender As Object, e As EventArgs)
        ' Load added these dropdown items in LOOKUPLIST row order, and nothing else adds to this
        ' menu. So the clicked item's index is also its row index.
        Dim LookupObject = CType(sender, ToolStripItem)
        ' The position of the menu item matches the row of the lookup list
        Dim index = ImportToolsToolStripMenuItem.DropDownItems.IndexOf(LookupObject)
        ' LOOKUPLIST_Id is the relation column the DataSet creates for the nested LOOKUPLIST and
        ' ITEM elements in the schema. It links each ITEM row to its list.
        Dim currentID = dsIDLookups.Tables("LOOKUPLIST").Rows(index).Item("LOOKUPLIST_Id")
        For Each row In dsIDLookups.Tables("ITEM").Select("LOOKUPLIST_Id=" & currentID, "Value ASC")
            ' Items arrive in ascending value order, with value becoming the tool number and
            ' display the description. They are appended without checking for numbers already
            ' present, so importing the same list twice adds the tools twice.
            Dim NextEntry = New ToolConfiguration(row("value"), row("display"), "", "", "", "", "", "", "", "Ounces")
            ' Initialize other properties as needed
            ToolConfigurations.Add(NextEntry)

            ' Add the tile to the ToolsPanel
            AddToolTile(NextEntry)
        Next
        hasUnsavedChanges = True

        ' Select the first tile if available
        If ToolsPanel.Controls.Count > 0 Then
            ' Simulate a click on the first tile
            Tile_Click(ToolsPanel.Controls(0), Nothing)
            ToolsPanel.Controls(0).Focus()
        End If
    End Sub

    ' Adds New Tool Tiles Based on Tool Data
    Private Sub AddToolTile(toolConfig As ToolConfiguration)
        Dim tile As New MeldeNor.HMI.MatteTile With {.InnerText = toolConfig.Description}
        tile.Text = toolConfig.Number
        tile.Width = toolsPanel.Width - 30 ' Adjust as needed
        ' Sized so about five tiles fit the panel height. With the designer's 679 by 507 panel,
        ' 679 / 5 - 20 = 115.8, which converts to a height of 116, and the width is 507 - 30 =
        ' 477.
        tile.Height = toolsPanel.Height / 5 - 20 ' Adjust as needed
        tile.BackColor = Color.CornflowerBlue
        tile.ForeColor = Color.WhiteSmoke
        tile.Margin = New Padding(5)
        ' The tile holds a reference to the list entry, not a copy. Edits made through
        ' LastSelected.Tag depend on this, and so does removal with
        ' ToolConfigurations.Remove(toolConfig).
        tile.Tag = toolConfig ' Store ToolInfo object in the Tag property
        tile.ContextMenuStrip = ContextMenuStrip1

        ' Enable focus for accessibility and availability of context menus
        tile.TabStop = True

        ' Add event handlers for both click and focus events
        AddHandler tile.Click, AddressOf Tile_Click
        ' GotFocus makes keyboard focus, such as tabbing, select the tile as a click would.
        AddHandler tile.GotFocus, AddressOf Tile_GotFocus

        toolsPanel.Controls.Add(tile)
    End Sub


    Private Sub Tile_GotFocus(sender As Object, e As EventArgs)
        ' This handler calls the same logic as Tile_Click when a tile receives focus
        If TypeOf sender Is MeldeNor.HMI.MatteTile Then
            Tile_Click(sender, e)
        End If
    End Sub


    ' Handles Saving the File
    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        If SaveConfiguration() Then
            MessageBox.Show("File Saved")
        End If
    End Sub

    Private Function SaveConfiguration() As Boolean
        Try
            ' Passing False overwrites the file. hasUnsavedChanges is cleared only after Serialize
            ' succeeds.
            Using writer As New StreamWriter(Me.DataPath & "FluidCalibration.xml", False)
                Dim xmlSerializer As New XmlSerializer(GetType(List(Of ToolConfiguration)))
                xmlSerializer.Serialize(writer, ToolConfigurations)
            End Using
            hasUnsavedChanges = False
            Return True ' Indicates success
        Catch ex As Exception
            ' Handle the error, e.g., show an error message
            MessageBox.Show("Error saving file: " & ex.Message, "Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False ' Indicates failure
        End Try
    End Function

    ' Creating Button Functionality for Tag Data
    Private Sub TagPickerButtonClicked(sender As Object, e As EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click, Button5.Click, Button6.Click, Button7.Click
        ' Buttons in the order of the fields they fill

        Dim entries = New Button() {Button1, Button2, Button3, Button4, Button5, Button6, Button7}
        ' Create Indexed Variable for Locating Which Button Was Clicked
        Dim clicked = CType(sender, Button)
        ' The order of the entries array gives the index TagPickerSelectionMade switches on: 0
        ' type, 1 requested, 2 measured, 3 displayed, 4 recipe, 5 output, 6 K-factor. Both lists
        ' must change together.
        buttonIndex = Array.IndexOf(entries, clicked)

        ' Assigning a new instance to a WithEvents field moves the OnSelection handler to it. Only
        ' the newest picker's selection reaches TagPickerSelectionMade.
        _picker = New AdministrationUniversalTagPicker
        _picker.DisplayForm(DataPath)

    End Sub

    ' Handles Data Return from Picker
    Private Sub TagPickerSelectionMade(data As String) Handles _picker.OnSelection
        ' Set so the filled box's TextChanged only scrolls to the end of the chosen tag.
        Me.isNotUserInput = True

        Select Case buttonIndex
            Case 0
                TypeBox.Text = data
            Case 1
                RequestedBox.Text = data
            Case 2
                MeasuredBox.Text = data
            Case 3
                DisplayedBox.Text = data
            Case 4
                RecipeBox.Text = data
            Case 5
                OutputBox.Text = data
            Case 6
                KFactorTagBox.Text = data
        End Select
        Me.isNotUserInput = False
        Tag_TextChanged(Nothing, EventArgs.Empty)
    End Sub


    Private Sub Tag_TextChanged(sender As Object, e As EventArgs) Handles _
        ToolNumberBox.TextChanged, ToolDescription.TextChanged, TypeBox.TextChanged, RequestedBox.TextChanged, MeasuredBox.TextChanged, KFactorTagBox.TextChanged, DisplayedBox.TextChanged, RecipeBox.TextChanged, OutputBox.TextChanged
        ' Changes made by code only move the caret to the end, so the tail of a long tag path is
        ' visible. Nothing is copied into the tool.
        If Me.isNotUserInput Then
            Dim textBox = CType(sender, TextBox)
            textBox.SelectionStart = textBox.Text.Length
            textBox.ScrollToCaret()
            Return
        End If
        If Not LastSelected Is Nothing Then
            ' Keep the selected tool and its tile up to date with the entered values
            Dim toolConfig = CType(LastSelected.Tag, ToolConfiguration)
            toolConfig.Number = Me.ToolNumberBox.Text
            toolConfig.Description = Me.ToolDescription.Text
            toolConfig.TypeTag = Me.TypeBox.Text
            toolConfig.RequestedTag = Me.RequestedBox.Text
            toolConfig.MeasuredTag = Me.MeasuredBox.Text
            toolConfig.KFactorTag = Me.KFactorTagBox.Text
            toolConfig.DisplayedTag = Me.DisplayedBox.Text
            toolConfig.RecipeFieldTag = Me.RecipeBox.Text
            toolConfig.OutputFieldTag = Me.OutputBox.Text

            ' A blank description is filled in from the number; for example, number "7" with an
            ' empty description becomes "Tool 7". Setting ToolDescription.Text below runs this
            ' handler again. On that second pass the description is no longer blank, so it does
            ' not repeat.
            If String.IsNullOrWhiteSpace(toolConfig.Description) AndAlso Not String.IsNullOrWhiteSpace(toolConfig.Number) Then
                toolConfig.Description = "Tool " & toolConfig.Number
                ' Update the ToolDescription text box to display the auto-filled value
                ToolDescription.Text = toolConfig.Description
            End If

            ' Update Labels on Tile
            LastSelected.InnerText = toolConfig.Description
            LastSelected.Text = toolConfig.Number

            LastSelected.Invalidate()
            hasUnsavedChanges = True
        End If
    End Sub
    Private Sub FlowUnitCombo_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Only choosing a list item raises SelectedIndexChanged. The combo keeps the default
        ' editable style, so text typed into it is not stored on the tool.
        If Not LastSelected Is Nothing AndAlso Not isNotUserInput Then
            Dim toolInfo = CType(LastSelected.Tag, ToolConfiguration)
            toolInfo.Unit = FlowUnitCombo.Text
            hasUnsavedChanges = True
        End If
    End Sub

    ''' <summary>
    ''' Each Propagate button copies the current box value to every tool in the list, including the
    ''' selected one. The mapping is Button14 type, 13 requested, 12 measured, 8 K-factor, 11
    ''' displayed, 10 recipe, 9 output and 15 unit. Tiles show only number and description, so none
    ''' of these needs a repaint.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        ToolConfigurations.ForEach(Sub(t)
                                       t.TypeTag = Me.TypeBox.Text
                                   End Sub)
        hasUnsavedChanges = True
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        ToolConfigurations.ForEach(Sub(t)
                                       t.RequestedTag = Me.RequestedBox.Text
                                   End Sub)
        hasUnsavedChanges = True
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ToolConfigurations.ForEach(Sub(t)
                                       t.MeasuredTag = Me.MeasuredBox.Text
                                   End Sub)
        hasUnsavedChanges = True
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ToolConfigurations.ForEach(Sub(t)
                                       t.KFactorTag = Me.KFactorTagBox.Text
                                   End Sub)
        hasUnsavedChanges = True
    End Sub


    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        ToolConfigurations.ForEach(Sub(t)
                                       t.DisplayedTag = Me.DisplayedBox.Text
                                   End Sub)
        hasUnsavedChanges = True
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ToolConfigurations.ForEach(Sub(t)
                                       t.RecipeFieldTag = Me.RecipeBox.Text
                                   End Sub)
        hasUnsavedChanges = True
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ToolConfigurations.ForEach(Sub(t)
                                       t.OutputFieldTag = Me.OutputBox.Text
                                   End Sub)
        hasUnsavedChanges = True
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        ToolConfigurations.ForEach(Sub(t)
                                       t.Unit = Me.FlowUnitCombo.Text
                                   End Sub)
        hasUnsavedChanges = True
    End Sub


    Private Sub ToolNumberBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Allow only digits and control keys such as Backspace
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) Then
            e.Handled = True ' Reject the key press
        End If
    End Sub


    ' Adds a new tool with the next free number
    Private Sub AddNewToolToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Find the next available tool number
        Dim nextToolNumber = (ToolConfigurations _
            .Select(Function(t)
                        Dim parsed As Integer
                        ' Numbers that do not parse as integers count as 0, and DefaultIfEmpty
                        ' makes an empty list give 1. For example, numbers "3", "12" and "A" give
                        ' a maximum of 12 and a new number of "13". The new number is the highest
                        ' plus one, so gaps are not reused.
                        Return If(Integer.TryParse(t.Number, parsed), parsed, 0)
                    End Function) _
            .DefaultIfEmpty(0).Max() + 1).ToString()

        ' Create a new tool configuration
        Dim newToolConfig As New ToolConfiguration(nextToolNumber, "Tool " & nextToolNumber, "", "", "", "", "", "", "", "Ounces")

        ' Add the new tool configuration to your ToolConfigurations list
        ToolConfigurations.Add(newToolConfig)

        ' Now, also add a corresponding tile to the ToolsPanel
        AddToolTile(newToolConfig)

        hasUnsavedChanges = True
        ' Select the newly added tile
        If ToolsPanel.Controls.Count > 0 Then
            ' AddToolTile appends, so the new tool's tile is the last control in the panel.
            Dim newTile = ToolsPanel.Controls(ToolsPanel.Controls.Count - 1)
            Tile_Click(newTile, Nothing) ' Use the existing click handler to select the tile
            newTile.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Removes the tile the context menu was opened on, found through SourceControl, which may not
    ''' be the selected tile. It then selects a neighbour, or clears and disables the fields when
    ''' none remain.
    ''' </summary>
    Private Sub RemoveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveToolStripMenuItem.Click
        ' Retrieve the tile that was right-clicked
        Dim tile As MeldeNor.HMI.MatteTile = sender.Owner.SourceControl
        Dim toolConfig = CType(tile.Tag, ToolConfiguration)

        ' Store the index of the tile before removal
        Dim removedIndex As Integer = ToolsPanel.Controls.IndexOf(tile)

        ' Remove the tile and the tool configuration
        ToolsPanel.Controls.Remove(tile)
        ToolConfigurations.Remove(toolConfig)
        hasUnsavedChanges = True

        ' Now we need to select the next appropriate tile
        If ToolsPanel.Controls.Count > 0 Then
            ' Determine the next index to select
            Dim nextSelectedIndex As Integer = If(removedIndex < ToolsPanel.Controls.Count, removedIndex, ToolsPanel.Controls.Count - 1)

            ' Keeps the same position when a tile followed the removed one, otherwise takes the
            ' new last tile. For example, removing index 2 of three tiles leaves two, so index 1
            ' is selected. Removing index 0 selects the tile that moved into index 0.
            Dim nextTile = ToolsPanel.Controls(nextSelectedIndex)
            Tile_Click(nextTile, Nothing)
            nextTile.Focus()
        Else
            ' Clear all fields if there are no tiles left or disable fields
            ClearToolDetails()
            EnableInputFields(False)

            ' Get rid of the Bold Border
            LastSelected = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Clears under isNotUserInput so the blanks are not written into the previously selected tool.
    ''' </summary>
    Private Sub ClearToolDetails()
        Me.isNotUserInput = True
        Me.ToolNumberBox.Text = ""
        Me.ToolDescription.Text = ""
        Me.TypeBox.Text = ""
        Me.RequestedBox.Text = ""
        Me.MeasuredBox.Text = ""
        Me.KFactorTagBox.Text = ""
        Me.DisplayedBox.Text = ""
        Me.RecipeBox.Text = ""
        Me.OutputBox.Text = ""
        Me.FlowUnitCombo.Text = ""
        Me.isNotUserInput = False
    End Sub


    Private Function TableExists()

        Dim ds = Files.ReadDataSet(Files.TABLE, Files.GetSchema(Files.TABLE), Me.DataPath)
        Dim Table = ds.Tables("Table").Select("Name='AdvancedFluidCalibration'").FirstOrDefault
        If Table Is Nothing Then
            Return False
        End If

        Dim fieldRows = ds.Tables("Field").Select("Table_Id=" & Table("Table_Id"))
        ' Define the fields as they appear in the Field table
        Dim fields() As String = "Id, ToolNumber, Date, Requested, Measured, Displayed, KFactorPrevious, KFactorNew, Operator, Comment".Replace(" ", "").Split(",")
        ' Define the corresponding data types as they appear in the Field table
        Dim dataTypes() As String = "System.Int32, System.Int32, System.DateTime, System.Decimal, System.Decimal, System.Decimal, System.Decimal, System.Decimal, System.String, System.String".Replace(" ", "").Split(",")

        Return fields.All(Function(fieldName)
                              Dim row = fieldRows.FirstOrDefault(Function(f) f("Name") = fieldName)
                              Dim index = Array.IndexOf(fields, fieldName)
                              Dim datatype = dataTypes(index)
                              Return Not row Is Nothing AndAlso row("DataType") = datatype
                          End Function)
    End Function

    ' Logic for Table Variations
    Private Function IsShownInOutputView()
        ' Populate the Table DataSet Object
        Dim dsTables = New DataSet
        ' Read the empty schema of the table definitions
        dsTables.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" &
  "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
  "  <xs:element name=""TABLES"">" &
  "    <xs:complexType>" &
  "      <xs:sequence>" &
  "        <xs:element maxOccurs=""unbounded"" name=""Table"">" &
  "          <xs:complexType>" &
  "            <xs:sequence>" &
  "              <xs:element name=""Name"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />" &
  "              <xs:element name=""Display"" type=""xs:string"" />" &
  "              <xs:element name=""StorageType"" type=""xs:int"" />" &
  "              <xs:element name=""CommandType"" type=""xs:int"" />" &
  "              <xs:element name=""IdentityColumn"" type=""xs:string"" />" &
  "              <xs:element name=""AppendMethod"" type=""xs:int"" />" &
  "              <xs:element name=""ConnectionString"" type=""xs:string"" />" &
  "              <xs:element name=""SchemaStyle"" type=""xs:int"" />" &
  "              <xs:element name=""SchemaLocation"" type=""xs:string"" />" &
  "              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />" &
  "              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />" &
  "              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />" &
  "              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />" &
  "              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />" &
  "              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />" &
  "              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />" &
  "              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />" &
  "              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />" &
  "              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />" &
  "              <xs:element maxOccurs=""unbounded"" name=""KeyField"">" &
  "                <xs:complexType>" &
  "                  <xs:sequence>" &
  "                    <xs:element name=""Name"" type=""xs:string"" />" &
  "                  </xs:sequence>" &
  "                </xs:complexType>" &
  "              </xs:element>" &
  "              <xs:element maxOccurs=""unbounded"" name=""Field"">" &
  "                <xs:complexType>" &
  "                  <xs:sequence>" &
  "                    <xs:element name=""Name"" type=""xs:string"" />" &
  "                    <xs:element name=""Display"" type=""xs:string"" />" &
  "                    <xs:element name=""DataType"" type=""xs:string"" />" &
  "                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />" &
  "                  </xs:sequence>" &
  "                </xs:complexType>" &
  "              </xs:element>" &
  "            </xs:sequence>" &
  "          </xs:complexType>" &
  "        </xs:element>" &
  "      </xs:sequence>" &
  "    </xs:complexType> " &
  " <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//Table"" />
              <xs:field xpath=""Name"" />
              </xs:unique> " &
  "</xs:element>" &
"</xs:schema>"))
        ' An unreadable table file counts as not shown, which leaves the menu item enabled.
        Try
            ' Read in the Data from the existing data
            dsTables.ReadXml(Me.DataPath & Files.TABLE)
        Catch ex As Exception
            ' If the data can't be read, treat the table as not shown
            Return False
        End Try
        ' Define a filter for the search criteria
        Dim query = dsTables.Tables("Table").Select("Name='AdvancedFluidCalibration'")
        ' Check for existence 
        If query.Length = 0 Then
            Return False
        Else ' Turn it on
            Dim row = query(0)
            Return row.Item("ShownInOutputView") = True
        End If
    End Function


    Private Sub UpdateShowInOutputViewMenuItem()
        If IsShownInOutputView() Then
            ShowInOutputViewToolStripMenuItem.Text = "✓ Shown in Output View" ' Checkmark indicates it's already shown
            ShowInOutputViewToolStripMenuItem.ForeColor = Color.Green
            ShowInOutputViewToolStripMenuItem.Enabled = False ' Disable the menu item since it's already shown
        Else
            ShowInOutputViewToolStripMenuItem.Text = "Show in Output View"
            ShowInOutputViewToolStripMenuItem.ForeColor = Color.Red
            ShowInOutputViewToolStripMenuItem.Enabled = True ' Enable the menu item
        End If
    End Sub


    Private Sub ShowInOutputViewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowInOutputViewToolStripMenuItem.Click
        ' Step 1: Load the TABLE.XML file into a DataSet object
        Dim dsTables = New DataSet
        ' Read the empty schema of the table definitions
        dsTables.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" &
                "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
  "  <xs:element name=""TABLES"">" &
  "    <xs:complexType>" &
  "      <xs:sequence>" &
  "        <xs:element maxOccurs=""unbounded"" name=""Table"">" &
  "          <xs:complexType>" &
  "            <xs:sequence>" &
  "              <xs:element name=""Name"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />" &
  "              <xs:element name=""Display"" type=""xs:string"" />" &
  "              <xs:element name=""StorageType"" type=""xs:int"" />" &
  "              <xs:element name=""CommandType"" type=""xs:int"" />" &
  "              <xs:element name=""IdentityColumn"" type=""xs:string"" />" &
  "              <xs:element name=""AppendMethod"" type=""xs:int"" />" &
  "              <xs:element name=""ConnectionString"" type=""xs:string"" />" &
  "              <xs:element name=""SchemaStyle"" type=""xs:int"" />" &
  "              <xs:element name=""SchemaLocation"" type=""xs:string"" />" &
  "              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />" &
  "              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />" &
  "              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />" &
  "              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />" &
  "              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />" &
  "              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />" &
  "              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />" &
  "              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />" &
  "              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />" &
  "              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />" &
  "              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />" &
  "              <xs:element maxOccurs=""unbounded"" name=""KeyField"">" &
  "                <xs:complexType>" &
  "                  <xs:sequence>" &
  "                    <xs:element name=""Name"" type=""xs:string"" />" &
  "                  </xs:sequence>" &
  "                </xs:complexType>" &
  "              </xs:element>" &
  "              <xs:element maxOccurs=""unbounded"" name=""Field"">" &
  "                <xs:complexType>" &
  "                  <xs:sequence>" &
  "                    <xs:element name=""Name"" type=""xs:string"" />" &
  "                    <xs:element name=""Display"" type=""xs:string"" />" &
  "                    <xs:element name=""DataType"" type=""xs:string"" />" &
  "                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />" &
  "                  </xs:sequence>" &
  "                </xs:complexType>" &
  "              </xs:element>" &
  "            </xs:sequence>" &
  "          </xs:complexType>" &
  "        </xs:element>" &
  "      </xs:sequence>" &
  "    </xs:complexType> " &
  " <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//Table"" />
              <xs:field xpath=""Name"" />
              </xs:unique> " &
  "</xs:element>" &
"</xs:schema>"))
        Try
            ' Read in the Data from the existing data
            dsTables.ReadXml(DataPath & Files.TABLE)
        Catch ex As Exception
            ' If the data can't be read, leave the setting unchanged
            Return
        End Try

        ' Step 2: Locate and modify the "AdvancedFluidCalibration" table
        Dim query = dsTables.Tables("Table").Select("Name='AdvancedFluidCalibration'")

        ' Check for existence
        If query.Length = 0 Then
            ' AdvancedFluidCalibration doesn't exist. THIS IS REQUIRED
            MsgBox("Required System table not found, critical issue!")
            Return
        Else
            ' Turn on "ShownInOutputView"
            Dim row = query(0)
            ' Only this flag changes, and this form only ever sets it True; the menu item is
            ' disabled afterwards. WriteXml writes current row values, so calling AcceptChanges
            ' first does not change the file content.
            row("ShownInOutputView") = True

            ' Step 3: Save the DataSet back to the TABLE.XML file
            dsTables.AcceptChanges() ' Accept changes to mark as unchanged in case of future operations
            dsTables.WriteXml(DataPath & Files.TABLE) ' Write changes back to the XML file
            UpdateShowInOutputViewMenuItem() ' Update the menu item to reflect the new state
        End If
    End Sub

    Public Class ToolConfiguration
        Public Number As String
        Public Description As String
        Public TypeTag As String
        Public RequestedTag As String
        Public MeasuredTag As String
        Public KFactorTag As String
        Public DisplayedTag As String
        Public RecipeFieldTag As String
        Public OutputFieldTag As String
        Public Unit As String

        Private Sub New() ' Used by the XML serializer
        End Sub

        ''' <summary>
        ''' The defaults give blank tags and "Ounces", the same unit the import and add paths pass
        ''' explicitly.
        ''' </summary>
        Public Sub New(number As String, description As String, Optional typeTag As String = "", Optional requestedTag As String = "", Optional measuredTag As String = "", _
                       Optional kFactorTag As String = "", Optional displayedTag As String = "", Optional recipeFieldTag As String = "", Optional outputFieldTag As String = "", Optional unit As String = "Ounces")
            Me.Number = number
            Me.Description = description
            Me.TypeTag = typeTag
            Me.RequestedTag = requestedTag
            Me.MeasuredTag = measuredTag
            Me.KFactorTag = kFactorTag
            Me.DisplayedTag = displayedTag
            Me.RecipeFieldTag = recipeFieldTag
            Me.OutputFieldTag = outputFieldTag
            Me.Unit = unit


        End Sub
    End Class


End Class
