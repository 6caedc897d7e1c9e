''' <summary>
''' Edits the recipe dataset through a form that lists the RECIPE rows and, for the selected recipe,
''' shows its detail controls and its RecipeField mappings, linked by Recipe_Id. Each list item's
''' Tag holds its DataRow, so control edits flow back through SetDirty and SetRecipeRow into that
''' row, while bChangingForm blocks the write-back whenever code itself fills the controls. A copy
''' taken when RecipeDataset is set, and after each successful save, is the baseline for the
''' unsaved-changes check. Table.xml, Tag.xml, TagGroup.xml and Environment.xml under DataPath feed
''' the combos, the field dialog and automatic tag-group mapping. RecipeDataset and DataPath must be
''' set before Load runs.
''' </summary>
Public Class AdministrationRecipe
    ''' <summary>
    ''' The live dataset. Its rows are edited in place, and list items in both ListViews hold
    ''' references to them, so a row replaced rather than edited would no longer match its list
    ''' item.
    ''' </summary>
    Private dsRecipe As DataSet
    ''' <summary>
    ''' Baseline for change detection. Only its GetXml text is ever compared, so it just needs to
    ''' serialize the same as dsRecipe did at the last load or successful save.
    ''' </summary>
    Private dsRecipe_Original As DataSet
    ''' <summary>
    ''' Used as a plain string prefix, so "Table.xml" and the other file names are appended directly
    ''' and the value needs its own trailing separator. A value starting with "HTTP" in any case
    ''' switches saving and QuickXAML output to remote handling.
    ''' </summary>
    Private sDataPath As String
    ''' <summary>
    ''' True while code is filling controls. SetDirty and TableChanged check it so that control
    ''' events raised by programmatic changes do not write into the selected row or reload combos.
    ''' </summary>
    Private bChangingForm As Boolean = False
    ''' <summary>
    ''' Raised only at the end of SaveData, and only when the remote or local write succeeded.
    ''' Handlers receive the same dataset instance the form keeps editing.
    ''' </summary>
    Public Event Recipe_Dataset_Accepted(ByVal sender As Object, ByVal dsRecipe As DataSet, sDataPath As String)
    ''' <summary>
    ''' Starts at -1. TableChanged moves it to 0 on its first call and afterwards stores
    ''' cboTable.SelectedIndex. Being typed Object, the comparison and addition there are
    ''' late-bound.
    ''' </summary>
    Private previousIndex As Object = -1

    Public Property RecipeDataset As DataSet
        Get
            Return dsRecipe
        End Get
        Set(value As DataSet)
            dsRecipe = value
            ' The setter takes the snapshot at once, so assigning the property is what starts a
            ' clean editing session. Assigning Nothing throws on the Copy call.
            dsRecipe_Original = dsRecipe.Copy
        End Set
    End Property

    Public Property DataPath As String
        Get
            Return sDataPath
        End Get
        Set(value As String)
            ' Not checked or normalized here. Every file path in the form is built by
            ' concatenating this value with a file name, as in sDataPath & "Tag.xml".
            sDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' The dirty check compares serialized XML with the snapshot taken by RecipeDataset or by the
    ''' last save. Yes saves and closes only when the save succeeds, No closes and drops the edits,
    ''' and Cancel keeps the form open.
    ''' </summary>
    Private Sub AdministrationRecipe_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The check compares text. An edit that is later typed back to its old value leaves the
        ' XML equal, and the form closes without asking.
        If dsRecipe.GetXml <> dsRecipe_Original.GetXml Then
            Dim result As MsgBoxResult = MsgBox("Recipe information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
            If result = MsgBoxResult.Yes Then
                SaveData()
                ' If the name box is red or the write failed, SaveData leaves the snapshot alone,
                ' the XML still differs, and the close is cancelled so the edits are not lost.
                If dsRecipe.GetXml <> dsRecipe_Original.GetXml Then e.Cancel = True
            ElseIf result = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub AdministrationRecipe_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Reports the form title through the analytics singleton before any data work begins.
        DataservAnalytics.Analytics.Instance.Form(Me.Text)
        ' The flag stays set for the whole initial fill, so no control event raised while building
        ' menus and the recipe list writes into a row.
        bChangingForm = True
        ' Tag-group menu items are built once per load. Opening the form again creates a new
        ' instance, so the items are not duplicated.
        AddTagblockMenuItems()
        ' No recipe is selected after this, so the detail panel keeps its designer state until the
        ' user clicks a recipe.
        SetRecipes()
        bChangingForm = False
    End Sub

    Private Sub AddTagblockMenuItems()
        Dim dsTags As New DataSet
        ' The schema is read before the data so the TAGGROUP table exists even when TagGroup.xml
        ' is absent. The loop below then sees zero rows and the menu stays empty instead of
        ' failing.
        dsTags.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGGROUPS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAGGROUP"">          <xs:complexType>            <xs:sequence>              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""GroupSource"" type=""xs:string"" />              <xs:element name=""PollFrequency"" type=""xs:long"" />              <xs:element name=""Designator"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        ' The file is optional here, unlike in EditRecipeField, which reads Tag.xml without
        ' checking that it exists.
        If IO.File.Exists(sDataPath & "TagGroup.xml") Then dsTags.ReadXml(sDataPath & "TagGroup.xml")
        For Each dr As DataRow In dsTags.Tables("TAGGROUP").Rows
            Dim mnu As New ToolStripMenuItem
            ' The group name is the only link between the menu item and its group, because
            ' ImportTagGroup reads it back from the sender's Text.
            mnu.Text = dr("GroupName")
            ' Every item shares one handler, which tells groups apart only by the clicked item's
            ' Text.
            AddHandler mnu.Click, AddressOf ImportTagGroup
            mnuTagBlock.DropDownItems.Add(mnu)
        Next
    End Sub

    ''' <summary>
    ''' Maps every tag in one group onto the selected recipe. Each tag gets a RecipeField whose
    ''' Destination is "TAGGROUP::group::TAG::name". FindBestFieldSource guesses a Source and
    ''' Display from the recipe's source table or the environment items, and HandleFieldUpdate adds
    ''' the row and refreshes the list. Nothing happens unless exactly one recipe is selected.
    ''' </summary>
    Private Sub ImportTagGroup(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If lvRecipe.SelectedItems.Count = 1 Then
                Dim sTagGroup As String = CType(sender, ToolStripMenuItem).Text
                Dim dsTags As New DataSet
                dsTags.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAG"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""Source"" type=""xs:string"" />              <xs:element name=""TagType"" type=""xs:int"" />              <xs:element name=""BitPos"" type=""xs:int"" />              <xs:element name=""Alias"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""InitialValue"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                ' Without Tag.xml the TAG table is empty, so after the optional delete nothing is
                ' imported.
                If IO.File.Exists(sDataPath & "Tag.xml") Then dsTags.ReadXml(sDataPath & "Tag.xml")
                ' Yes selects every row in lvField so DeleteFields removes them all from both the
                ' list and the RecipeField table. DoEvents then lets the list repaint before the
                ' import loop adds the new rows.
                If MsgBox("Delete Current Field Mappings?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1, "Start from scratch?") = MsgBoxResult.Yes Then
                    For Each lvi As ListViewItem In lvField.Items
                        lvi.Selected = True
                    Next
                    DeleteFields()
                    Application.DoEvents()
                End If

                ' The filter text is built by concatenation, so a group name containing a single
                ' quote makes the expression invalid. The exception then goes to the outer Catch
                ' and is shown with its stack trace.
                For Each drTag As DataRow In dsTags.Tables("TAG").Select("GroupName='" & sTagGroup & "'")
                    ' sTag is only the fallback display text. The Destination below always uses
                    ' the tag's Name, even when an alias is used for display.
                    Dim sTag As String = ""
                    Dim drTags() As DataRow = Nothing
                    'check if alias

                    If drTag("Name").ToString.Contains("[") Then
                        ' Names containing "[" are displayed by Alias when it is non-blank,
                        ' otherwise by Name.
                        If Not IsDBNull(drTag("Alias")) AndAlso Not String.IsNullOrWhiteSpace(drTag("Alias")) Then
                            sTag = drTag("Alias")
                        Else
                            sTag = drTag("Name")
                        End If
                    Else
                        sTag = drTag("Name")
                    End If
                    'This is interesting.. basically matching on destination..
                    drTags = dsRecipe.Tables("RecipeField").Select("Recipe_Id=" & CType(lvRecipe.SelectedItems.Item(0).Tag, DataRow)("Recipe_Id").ToString & " AND Destination='TAGGROUP::" & sTagGroup & "::TAG::" & drTag("Name").ToString & "'")
                    Dim drField As DataRow = Nothing
                    ' A new row is created detached, with only Recipe_Id set. HandleFieldUpdate at
                    ' the end of the iteration is what adds it to the table.
                    If drTags.Length = 0 Then
                        drField = dsRecipe.Tables("RecipeField").NewRow
                        drField("Recipe_Id") = CType(lvRecipe.SelectedItems.Item(0).Tag, DataRow)("Recipe_Id")
                    Else
                        ' With more than one match only the first is updated, and the others are
                        ' left as they are.
                        drField = drTags(0)
                    End If
                    ' Rewriting the destination of a matched row leaves its value unchanged, but
                    ' it keeps new and matched rows on the same path from here on.
                    drField("Destination") = "TAGGROUP::" & sTagGroup & "::TAG::" & drTag("Name")

                    Try
                        ' "N/A" stands in for a missing alias so FindBestFieldSource always
                        ' receives a string to run EndsWith on.
                        Dim sAlias As String = "N/A"
                        If Not drTag("Alias") Is Nothing AndAlso Not IsDBNull(drTag("Alias")) Then sAlias = drTag("Alias")
                        ' The destination string, not the tag's source, is passed as the
                        ' sTagSource argument. The result is {source field, display}. An empty
                        ' display falls back to sTag, and an unmatched source is stored as "".
                        Dim sSource As String() = FindBestFieldSource(drField("Destination"), sAlias, drTag("Name"))
                        'lets see if we can match a source field
                        drField("Source") = sSource(0)
                        'lets see if we can find the field description
                        drField("Display") = IIf(String.IsNullOrWhiteSpace(sSource(1)), sTag, sSource(1))
                    Catch ex As Exception
                        ' Reached when the lookup throws, for example when the recipe's
                        ' SourceTable is not in Table.xml. Tags whose names contain "[" are then
                        ' skipped entirely; a new row for them is never added, and an existing one
                        ' keeps its new destination without being refreshed.
                        If drTag("Name").ToString.Contains("[") Then
                            Continue For
                        End If
                        ' Other tags are still mapped, with an empty source and a display made
                        ' from sTag by the camel-case helper.
                        drField("Source") = ""
                        drField("Display") = AlveZa.Global.Functions.AddSpacesToCamelCase(sTag, True, False)
                    End Try
                    ' Passing Nothing as sender tells HandleFieldUpdate there is no dialog to
                    ' close.
                    HandleFieldUpdate(Nothing, drField)
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the environment items from the global configuration path, which differs from
    ''' sDataPath. On any read failure the default environment is built, written back to that path
    ''' and returned, so later reads find a file. The function is untyped, so callers cast the
    ''' result to DataSet.
    ''' </summary>
    Private Function LoadData()
        Dim dsDataEnvironment As New DataSet
        dsDataEnvironment.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" targetNamespace=""http://tempuri.org/DataEngineEnvironment.xsd"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ENVIRONMENT"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""ENVIRONMENTITEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Value"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""DataType"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Location"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMin"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMax"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        Try
            dsDataEnvironment.ReadXml(AlveZa.Global.Configuration.ConfigurationDataPath & "Environment.xml")
        Catch exCreateEnvironmentFile As Exception
            ' The default dataset replaces the schema-only one, so its table layout comes from
            ' GetDefaultEnvironment and not from the schema above.
            dsDataEnvironment = CalveVelItem.GetDefaultEnvironment
            ' A failure to write here is not caught and goes to the caller.
            dsDataEnvironment.WriteXml(AlveZa.Global.Configuration.ConfigurationDataPath & "Environment.xml")
        End Try
        Return dsDataEnvironment
    End Function


    Private Sub SetRecipes()
        ' One list item per RECIPE row, in table order. The items are only added and never
        ' cleared, so this is meant to run once per form.
        For li As Integer = 0 To dsRecipe.Tables("RECIPE").Rows.Count - 1
            SetRecipe(dsRecipe.Tables("RECIPE").Rows(li))
        Next
    End Sub

    Private Sub SetRecipe(dr As DataRow)
        Dim lvi As ListViewItem = Nothing
        ' Rows already listed are recognized by reference identity of the item's Tag, not by name.
        ' A new row gets an item showing its Display, with the row stored in the Tag.
        If lvRecipe.Items.Cast(Of ListViewItem).Any(Function(lvii) CType(lvii.Tag, DataRow) Is dr) Then
            lvi.SubItems(0).Text = dr("Display")
        Else
            lvi = lvRecipe.Items.Add(dr("Display"))
            lvi.Tag = dr
        End If
    End Sub
    'you have recipe tables
    'you have recipe fields.. how to match

    Private Function FindBestFieldSource(sTagSource As String, sAlias As String, sName As String) As String()
        ' Static locals in an instance method live as long as this form instance. Table.xml and
        ' Environment.xml are therefore read on the first call only, and later edits to those
        ' files are not seen until the form is reopened.
        Static dsTables As DataSet = Nothing
        Static dsEnvironment As DataSet = Nothing
        Dim drTables() As DataRow
        Dim drFields() As DataRow
        Dim decideS As String
        Dim decideD As String

        ' Two empty strings mean "no match". The caller checks index 0 indirectly by storing it as
        ' the Source.
        Dim sFinal As String() = {"", ""}

        ' The table lookup that follows uses the selected recipe's SourceTable. If that name is
        ' not in Table.xml, drTables(0) throws and the exception reaches ImportTagGroup's inner
        ' Catch.
        If dsTables Is Nothing Then dsTables = GetTables()
        If dsEnvironment Is Nothing Then dsEnvironment = CType(LoadData(), DataSet)
        'Find Table
        drTables = dsTables.Tables("Table").Select("Name='" & ((CType(Me.lvRecipe.SelectedItems.Item(0).Tag, DataRow)("SourceTable"))) & "'")
        'Get table fields
        drFields = dsTables.Tables("Field").Select("Table_Id=" & drTables(0)("Table_Id"))
        'Looking for X_Y pattern
        For Each drField In drFields
            ' The first field that passes any test wins, so field order in Table.xml decides ties.
            ' Example: destination "TAGGROUP::Line1::TAG::Speed" against field "Speed" matches
            ' through sTagSource.EndsWith("Speed"). An empty alias or an empty field name makes
            ' EndsWith true, so the first field is taken.
            decideS = drField("Name")
            decideD = AlveZa.Global.Functions.AddSpacesToCamelCase(drField("Name"), False, False)
            ' The tests compare the destination, the raw field name, its spaced form and the alias
            ' in both directions, using equality or EndsWith. A looser pass on the alias follows
            ' only when all of them fail.
            If decideS = sTagSource OrElse decideS.EndsWith(sTagSource) OrElse sTagSource.EndsWith(decideS) OrElse decideD = sTagSource OrElse sAlias = sTagSource OrElse decideD.EndsWith(sTagSource) OrElse sTagSource.EndsWith(decideD) OrElse sAlias.EndsWith(sTagSource) OrElse sTagSource.EndsWith(sAlias) OrElse sAlias.EndsWith(decideD) OrElse sAlias.EndsWith(decideS) Then
                sFinal(0) = decideS
                sFinal(1) = drField("Display")
                Exit For
            Else
                Try
                    ' Drops the last underscore segment of the alias and tries again. Example:
                    ' "Oven_Temp_PV" splits into three parts, and 12 - 1 - 2 = 9 characters gives
                    ' "Oven_Temp", which is then compared by suffix with the destination and both
                    ' forms of the field name.
                    If sAlias.Contains("_") Then
                        Dim sAliasArray() As String = sAlias.Split("_"c)
                        Dim shortened As String = sAlias.Substring(0, sAlias.Length - 1 - sAliasArray(sAliasArray.Length - 1).Length)
                        If shortened.EndsWith(sTagSource) OrElse sTagSource.EndsWith(shortened) OrElse shortened.EndsWith(decideD) OrElse shortened.EndsWith(decideS) Then
                            sFinal(0) = decideS
                            sFinal(1) = drField("Display")
                            Exit For
                        End If
                    End If
                Catch ex As Exception
                End Try

            End If
        Next

        ' Environment items are tried only when no table field matched, so a table field always
        ' takes precedence over an environment item.
        If sFinal(0) = "" Then
            For Each drEnv As DataRow In dsEnvironment.Tables("ENVIRONMENTITEM").Rows
                Dim sEnvironmentName As String = AlveZa.Global.Functions.AddSpacesToCamelCase(drEnv("Name"), False, False)
                If sEnvironmentName = "Evacuation Level" Then Console.WriteLine("heck")
                ' The spaced alias does not depend on drEnv, so it is recomputed on every pass
                ' with the same result.
                Dim sSpacedAlias As String = AlveZa.Global.Functions.AddSpacesToCamelCase(sAlias, False, False)
                If sEnvironmentName = sTagSource OrElse sEnvironmentName.EndsWith(sTagSource) OrElse sTagSource.EndsWith(sEnvironmentName) OrElse sEnvironmentName = sAlias OrElse sEnvironmentName = sSpacedAlias OrElse sSpacedAlias.EndsWith(sEnvironmentName) Then
                    ' Environment sources carry the "ENVIRONMENT::" prefix. cmdQuickXAML relies on
                    ' "::" in Source to leave such fields out of the generated form.
                    sFinal(0) = "ENVIRONMENT::" & drEnv("Name")
                    sFinal(1) = drEnv("Display")
                    Exit For
                End If
            Next
        End If
        ' The caller reads both indices without checking length, which is safe to do because the
        ' array always has two elements.
        Return sFinal
    End Function

    Private Function GetTables() As DataSet
        Dim dsTables As New DataSet
        ' Loading the schema makes ADO.NET create child tables KeyField and Field from the nested
        ' elements, linked to Table by a generated Table_Id column. That column is what the
        ' Select("Table_Id=...") calls rely on. Table Name is unique under Constraint2.
        dsTables.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//Table"" />
              <xs:field xpath=""Name"" />
              </xs:unique> </xs:element></xs:schema>"))
        Try
            ' Any read failure is swallowed, which leaves empty tables. FindBestFieldSource then
            ' fails on its drTables(0) lookup instead of here.
            dsTables.ReadXml(sDataPath & "Table.xml")
        Catch ex As Exception
        End Try
        Return dsTables
    End Function


    Private Sub lvRecipe_KeyUp(sender As Object, e As KeyEventArgs) Handles lvRecipe.KeyUp
        ' Only Delete is handled, and it acts only when exactly one recipe is selected.
        If e.KeyCode = Keys.Delete Then
            DeleteRecipe()
        End If
    End Sub

    ''' <summary>
    ''' Fires for every selection change, including the moment a selection drops to zero. The detail
    ''' panel is cleared for zero or several selections and filled for exactly one, all with
    ''' bChangingForm set so that filling controls does not write back.
    ''' </summary>
    Private Sub lvRecipe_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvRecipe.SelectedIndexChanged
        bChangingForm = True
        If lvRecipe.SelectedItems.Count = 1 Then
            SetRecipeDetail(lvRecipe.SelectedItems.Item(0).Tag)
        Else
            DisableRecipeDetail()
        End If
        bChangingForm = False
        'Check each field in recipe (should be), to see if valid AdministrationPrintCondition
        ValidateRecipeFields()
    End Sub

    ''' <summary>
    ''' Clearing the text boxes raises TextChanged. The caller has already set bChangingForm, so
    ''' SetDirty ignores those events.
    ''' </summary>
    Private Sub DisableRecipeDetail()
        ViewBtn.Enabled = False
        chkShowToUser.Enabled = False
        txtName.Text = ""
        txtDisplay.Text = ""
        txtXAMLFile.Text = ""
        txtXAMLFile.Enabled = False
        cboLookupField.Enabled = False
        cboTable.Enabled = False
        cboTriggerField.Enabled = False
        cboKeyComponentMaster.Enabled = False
        txtName.Enabled = False
        txtDisplay.Enabled = False
        lvField.Items.Clear()
        lvField.Enabled = False
        chkRequiresRevisions.Checked = False
        chkRequiresRevisions.Enabled = False
    End Sub

    ''' <summary>
    ''' Fills every detail control from dr. Name, Display, SourceTable, LookupField, TriggerField
    ''' and RequiresRevisionLogs are converted implicitly, so a DBNull in any of them throws; only
    ''' XAMLFile and ShowToUser are guarded. SetTableCombo runs before SetLookupField, and both read
    ''' Table.xml.
    ''' </summary>
    Private Sub SetRecipeDetail(dr As DataRow)
        'if we get a null pointer error here it's possible that there is no master available
        txtName.Text = dr("Name")
        txtXAMLFile.Text = If(dr("XAMLFile") Is DBNull.Value, "", dr("XAMLFile"))
        txtDisplay.Text = dr("Display")
        SetTableCombo(dr("SourceTable"))
        SetLookupField(dr("SourceTable"), dr("LookupField"))
        ' SetFields and SetTriggerField both read the selected list item's row, so they need
        ' exactly one recipe selected, which the caller guarantees.
        SetFields()
        SetTriggerField(dr("TriggerField"))

        ViewBtn.Enabled = True
        txtName.Enabled = True
        txtXAMLFile.Enabled = True
        txtDisplay.Enabled = True
        cboTable.Enabled = True
        cboLookupField.Enabled = True
        cboTriggerField.Enabled = True
        lvField.Enabled = True
        chkRequiresRevisions.Enabled = True
        ' Needs a Boolean-convertible value. A new recipe gets False from AddRecipe.
        chkRequiresRevisions.Checked = dr("RequiresRevisionLogs")
        cboKeyComponentMaster.Enabled = True
        cboKeyComponentMaster.Items.Clear()
        cboKeyComponentMaster.DisplayMember = "Display"
        cboKeyComponentMaster.ValueMember = "Value"
        ' Item 0 is "NONE" with value "". It stays selected unless another recipe's name equals
        ' the stored master.
        cboKeyComponentMaster.Items.Add(New ObjectComboItem("NONE", ""))
        ' Writing "" into a null column changes the serialized XML, because GetXml omits null
        ' columns. Just viewing such a recipe therefore makes the dataset differ from the
        ' snapshot, and closing then prompts to save.
        If dr("KeyComponentMaster") Is DBNull.Value Then dr("KeyComponentMaster") = ""
        cboKeyComponentMaster.SelectedIndex = 0
        ' Every other recipe is offered by Name, and the recipe being shown is excluded by
        ' reference. A stored master name that no longer exists leaves "NONE" selected.
        For Each recipeDataItem As DataRow In dsRecipe.Tables("RECIPE").Rows
            If Not recipeDataItem Is dr Then
                Dim ind As Integer = cboKeyComponentMaster.Items.Add(New ObjectComboItem(recipeDataItem("Name"), recipeDataItem("Name")))
                If Not dr("KeyComponentMaster") Is DBNull.Value Then
                    If dr("KeyComponentMaster") = recipeDataItem("Name") Then
                        cboKeyComponentMaster.SelectedIndex = ind
                    End If
                End If
            End If
        Next
        chkShowToUser.Enabled = True
        Try
            ' A DBNull or non-Boolean ShowToUser throws here. The exception is swallowed and the
            ' check box keeps its previous state.
            chkShowToUser.Checked = dr("ShowToUser")
        Catch ex As Exception
        End Try

    End Sub

    Private Sub SetTableCombo(sTable As String)
        Dim dsTables As New DataSet
        dsTables.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//Table"" />
              <xs:field xpath=""Name"" />
              </xs:unique> </xs:element></xs:schema>"))
        ' ReadXml is not guarded, so a missing or unreadable Table.xml throws out of
        ' SetRecipeDetail.
        dsTables.ReadXml(sDataPath & "Table.xml")
        AlveZa.Global.Functions.FillObjectCombo(cboTable, dsTables.Tables("Table").Select(), sTable)
    End Sub

    Private Sub SetLookupField(sTable As String, sField As String)
        Dim dsTables As New DataSet
        dsTables.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//Table"" />
              <xs:field xpath=""Name"" />
              </xs:unique> </xs:element></xs:schema>"))
        dsTables.ReadXml(sDataPath & "Table.xml")
        ' Exactly one match is required. Otherwise the id stays -1, no Field row has that
        ' Table_Id, and the lookup combo gets an empty list.
        Dim drTables() As DataRow = dsTables.Tables("Table").Select("Name='" & sTable & "'")
        Dim iTableId As Integer = -1
        If drTables.Length = 1 Then iTableId = drTables(0)("Table_Id")
        Dim drFields() As DataRow = dsTables.Tables("Field").Select("Table_Id=" & iTableId.ToString)
        AlveZa.Global.Functions.FillObjectCombo(cboLookupField, drFields, sField)
    End Sub


    Private Sub SetFields()
        lvField.Items.Clear()
        ' The column is named "RECIPE_Id" here and "Recipe_Id" elsewhere. DataRow lookup by name
        ' is case-insensitive, so both resolve to the same column.
        Dim iRecipeId As Integer = CType(lvRecipe.SelectedItems.Item(0).Tag, DataRow)("RECIPE_Id")
        For li As Integer = 0 To dsRecipe.Tables("RecipeField").Rows.Count - 1
            ' Rows are scanned in table order, which is also the order they appear in lvField.
            If dsRecipe.Tables("RecipeField").Rows(li)("RECIPE_Id") = iRecipeId Then
                SetField(dsRecipe.Tables("RecipeField").Rows(li))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Updates an existing item whose Tag is this exact row, or appends one. Subitems are Source,
    ''' Destination and Display in that order, and other code reads them by those indices.
    ''' </summary>
    Private Sub SetField(dr As DataRow)
        For Each lvi As ListViewItem In lvField.Items
            If CType(lvi.Tag, DataRow) Is dr Then
                lvi.SubItems(0).Text = dr("Source")
                lvi.SubItems(1).Text = dr("Destination")
                lvi.SubItems(2).Text = dr("Display")
                Exit Sub
            End If
        Next
        Dim lviNew As ListViewItem = lvField.Items.Add(dr("Source"))
        lviNew.SubItems.Add(dr("Destination"))

        Try
            ' Display goes through ToString, so a DBNull shows as an empty subitem. The Catch only
            ' covers errors from this one call.
            lviNew.SubItems.Add(dr("Display").ToString)
        Catch ex As Exception
            Console.Write("F")
        End Try
        ' The Tag holds the row itself. DeleteFields, mnuReplaceErase and cmdEditField all reach
        ' the data through it.
        lviNew.Tag = dr
    End Sub

    Private Sub SetTriggerField(sTriggerField As String)
        Dim iRecipeId As Integer = CType(lvRecipe.SelectedItems.Item(0).Tag, DataRow)("RECIPE_Id")
        ' The trigger combo is filled with all RecipeField rows of this recipe, with sTriggerField
        ' as the value to select.
        AlveZa.Global.Functions.FillObjectCombo(cboTriggerField, dsRecipe.Tables("RecipeField").Select("RECIPE_Id=" & iRecipeId.ToString), sTriggerField)
    End Sub

    ''' <summary>
    ''' Shared handler for every detail control. txtName's colour is reset before any guard, so each
    ''' change gives the name a fresh check. A ConstraintException while writing the row, raised
    ''' when the dataset rejects the new values, turns the box red, and SaveData refuses to save
    ''' while it is red.
    ''' </summary>
    Private Sub SetDirty(sender As Object, e As EventArgs) Handles txtName.TextChanged,
        txtDisplay.TextChanged, cboTable.SelectedIndexChanged, txtXAMLFile.TextChanged,
        cboLookupField.SelectedIndexChanged, chkRequiresRevisions.CheckedChanged, chkShowToUser.CheckedChanged,
        cboTriggerField.SelectedIndexChanged, cboKeyComponentMaster.SelectedIndexChanged
        Try
            txtName.BackColor = System.Drawing.SystemColors.Window
            ' Programmatic fills set the flag, so only user edits reach SetRecipeRow.
            If bChangingForm Then Exit Sub
            If lvRecipe.SelectedItems.Count <> 1 Then Exit Sub
            Dim dr As DataRow = lvRecipe.SelectedItems.Item(0).Tag
            ' The whole row is rewritten from the controls on every change, not just the one field
            ' that raised the event.
            SetRecipeRow(dr)
        Catch ex As System.Data.ConstraintException
            txtName.BackColor = System.Drawing.Color.IndianRed
            Exit Sub
        End Try
    End Sub

    Private Sub SetRecipeRow(dr As DataRow)
        ' Name is written first, so when it breaks a constraint the exception leaves the rest of
        ' the row with its old values.
        dr("Name") = txtName.Text
        dr("Display") = txtDisplay.Text
        ' Combo values are copied only when something is selected. A combo with no selection
        ' leaves the stored value untouched instead of clearing it.
        If cboTable.SelectedIndex > -1 Then
            dr("SourceTable") = CType(cboTable.SelectedItem, ObjectComboItem).Value
        End If
        If cboLookupField.SelectedIndex > -1 Then
            dr("LookupField") = CType(cboLookupField.SelectedItem, ObjectComboItem).Value
        End If
        If cboTriggerField.SelectedIndex > -1 Then
            dr("TriggerField") = CType(cboTriggerField.SelectedItem, ObjectComboItem).Value
        End If
        If cboKeyComponentMaster.SelectedIndex > -1 Then
            dr("KeyComponentMaster") = CType(cboKeyComponentMaster.SelectedItem, ObjectComboItem).Value
        End If
        dr("RequiresRevisionLogs") = chkRequiresRevisions.Checked
        dr("ShowToUser") = chkShowToUser.Checked
        dr("XAMLFile") = txtXAMLFile.Text
        ' Keeps the recipe list text in step with Display. Both branches exit at the first
        ' matching item, since one row has one item.
        For Each lvi As ListViewItem In lvRecipe.Items
            If lvi.Tag Is dr Then
                If lvi.SubItems(0).Text <> dr("Display") Then
                    lvi.SubItems(0).Text = dr("Display")
                    Exit Sub
                Else
                    Exit Sub
                End If
            End If
        Next

    End Sub

    Private Sub cmdEditField_Click(sender As Object, e As EventArgs) Handles cmdEditField.Click, mnuEditField.Click
        If lvField.SelectedItems.Count <> 1 Then Exit Sub
        ' The selected item's Tag is an attached RecipeField row, so edits made by the dialog
        ' change the dataset directly.
        Dim dr As DataRow = lvField.SelectedItems.Item(0).Tag
        EditRecipeField(dr)
    End Sub

    ''' <summary>
    ''' Needs Tag.xml present. The dialog gets all tags, the fields of the table selected in
    ''' cboTable (none when no table is selected or Table.xml lacks it) and all environment items. dr may be detached (from AddRecipeField), and
    ''' HandleFieldUpdate adds it when the dialog reports an update.
    ''' </summary>
    Private Sub EditRecipeField(dr As DataRow)
        Dim dsTags As New DataSet
        dsTags.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAG"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""Source"" type=""xs:string"" />              <xs:element name=""TagType"" type=""xs:int"" />              <xs:element name=""BitPos"" type=""xs:int"" />              <xs:element name=""Alias"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""InitialValue"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        ' Not guarded, so a missing Tag.xml throws here, before the dialog opens.
        dsTags.ReadXml(sDataPath & "Tag.xml")

        Dim dsTables As New DataSet
        dsTables.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//Table"" />
              <xs:field xpath=""Name"" />
              </xs:unique> </xs:element></xs:schema>"))
        dsTables.ReadXml(sDataPath & "Table.xml")
        ' Fields come from the table currently chosen in cboTable, which may not yet be saved into
        ' the recipe row. An unmatched name gives an empty field list.
        Dim drTable As DataRow() = If(cboTable.SelectedItem Is Nothing, New DataRow() {}, dsTables.Tables("Table").Select("name='" & CType(cboTable.SelectedItem, ObjectComboItem).Value & "'"))
        Dim drFields As DataRow() = If(drTable.Length = 0, New DataRow() {}, dsTables.Tables("Field").Select("Table_Id=" & drTable(0)("Table_Id").ToString))


        Dim dsEnvironment As New DataSet
        dsEnvironment.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" targetNamespace=""http://tempuri.org/DataEngineEnvironment.xsd"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ENVIRONMENT"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""ENVIRONMENTITEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Value"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""DataType"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Location"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMin"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMax"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

        Try
            ' Reads Environment.xml from sDataPath. On failure LoadData supplies the copy from the
            ' configuration path, creating the default there if needed.
            dsEnvironment.ReadXml(sDataPath & "Environment.xml")
        Catch exCreateDefaultEnv As Exception
            dsEnvironment = CType(LoadData(), DataSet)
        End Try
        Dim drEnv As DataRow() = dsEnvironment.Tables("ENVIRONMENTITEM").Select()
        Dim frmDetail As New DetailRecipeField
        frmDetail.DataPath = DataPath
        ' The handler is attached before the dialog opens, so any update it reports reaches
        ' HandleFieldUpdate, which adds a detached row and closes the dialog.
        AddHandler frmDetail.Recipe_Field_Updated, AddressOf HandleFieldUpdate
        frmDetail.RecipeField = dr
        ' Tags, fields and environment rows are passed as arrays and are not linked back to their
        ' files.
        frmDetail.DisplayDialog(dsTags.Tables("Tag").Select, drFields, drEnv)
    End Sub

    ''' <summary>
    ''' Adds dr to RecipeField only when no row in the table is this same object. The flag is set
    ''' when the row is found, so found rows are not added again. Then it closes the dialog if one
    ''' sent the event, and refreshes both the field list and the trigger combo.
    ''' </summary>
    Private Sub HandleFieldUpdate(sender As Object, dr As DataRow)
        Dim bNew As Boolean = False
        For li As Integer = 0 To dsRecipe.Tables("RecipeField").Rows.Count - 1
            If dsRecipe.Tables("RecipeField").Rows(li) Is dr Then
                bNew = True
                Exit For
            End If
        Next
        ' Adding an already attached row would throw, which is why the reference scan comes first.
        If Not bNew Then dsRecipe.Tables("RecipeField").Rows.Add(dr)
        ' The call is late-bound because sender is typed Object. ImportTagGroup passes Nothing to
        ' skip it.
        If Not sender Is Nothing Then sender.close()
        SetField(dr)
        ' The trigger list is rebuilt so a newly added field can be chosen as trigger. It is
        ' passed "" as the value to select.
        AlveZa.Global.Functions.FillObjectCombo(cboTriggerField, dsRecipe.Tables("RecipeField").Select("RECIPE_Id=" & CType(lvRecipe.SelectedItems.Item(0).Tag, DataRow)("RECIPE_Id")), "")
    End Sub

    Private Sub cmdAddField_Click(sender As Object, e As EventArgs) Handles cmdAddField.Click, mnuAddField.Click
        AddRecipeField()
    End Sub

    Private Sub AddRecipeField()
        ' Needs exactly one recipe, whose id the new field gets.
        If lvRecipe.SelectedItems.Count <> 1 Then Exit Sub
        ' NewRow creates a detached row with the table's schema. It joins the table only through
        ' HandleFieldUpdate, so closing the dialog without an update leaves the dataset unchanged.
        Dim dr As DataRow = dsRecipe.Tables("RecipeField").NewRow
        dr("Recipe_Id") = CType(lvRecipe.SelectedItems.Item(0).Tag, DataRow)("Recipe_Id")
        dr("Source") = ""
        dr("Destination") = ""
        dr("Display") = "New Recipe Field"
        EditRecipeField(dr)
    End Sub

    Private Sub lvField_KeyUp(sender As Object, e As KeyEventArgs) Handles lvField.KeyUp
        If e.KeyCode = Keys.Delete Then DeleteFields()
    End Sub

    Private Sub cmdDeleteField_Click(sender As Object, e As EventArgs) Handles cmdDeleteField.Click, mnuDeleteField.Click
        DeleteFields()
    End Sub

    Private Sub DeleteFields()
        ' The count check avoids the reverse loop when nothing is selected, though the loop alone
        ' would do nothing in that case either.
        If lvField.SelectedItems.Count = 0 Then Exit Sub
        ' Iterating backwards keeps the indices not yet visited valid while items are removed.
        For li As Integer = lvField.Items.Count - 1 To 0 Step -1
            If lvField.Items(li).Selected Then
                Dim dr As DataRow = lvField.Items(li).Tag
                ' Rows.Remove detaches the row entirely rather than marking it deleted, so it
                ' disappears from GetXml at once and the dirty check sees the removal.
                dsRecipe.Tables("RecipeField").Rows.Remove(dr)
                lvField.Items.Remove(lvField.Items(li))
            End If
        Next
    End Sub

    Private Sub cmdAddRecipe_Click(sender As Object, e As EventArgs) Handles cmdAddRecipe.Click
        AddRecipe()
    End Sub

    Private Sub AddRecipe()
        ' The row gets default values before being added, so required columns such as ShowToUser
        ' and RequiresRevisionLogs are never null.
        Dim dr As DataRow = dsRecipe.Tables("Recipe").NewRow
        ' Now.Ticks is read separately for Name, Display and XAMLFile, so the three numbers can
        ' differ. Each click gives a new Name as long as two clicks are not within the same tick.
        dr("Name") = "NewRecipe_" & Now.Ticks
        dr("Display") = "New Recipe " & Now.Ticks
        dr("XAMLFile") = "NewRecipe_" & Now.Ticks & ".xml"
        ' Defaults come from the first items of whatever the combos hold, which reflects the
        ' recipe last shown. If nothing was shown they hold "".
        If cboTable.Items.Count > 0 Then dr("SourceTable") = CType(cboTable.Items(0), ObjectComboItem).Value Else dr("SourceTable") = ""
        If cboLookupField.Items.Count > 0 Then dr("LookupField") = CType(cboLookupField.Items(0), ObjectComboItem).Value Else dr("LookupField") = ""
        If cboTriggerField.Items.Count > 0 Then dr("TriggerField") = CType(cboTriggerField.Items(0), ObjectComboItem).Value Else dr("TriggerField") = ""
        dr("ShowToUser") = True
        dr("RequiresRevisionLogs") = False
        dsRecipe.Tables("Recipe").Rows.Add(dr)
        ' The new recipe is listed at the end but not selected, so the detail panel keeps showing
        ' the previous selection.
        Dim lvi As ListViewItem = lvRecipe.Items.Add(dr("Display"))
        lvi.Tag = dr

    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub

    ''' <summary>
    ''' Saves only when the XML differs from the snapshot and txtName is not red. Remote paths get
    ''' the file through a PutFile request, and local paths go through WriteDatasetWithBackup. bSend
    ''' stays True only on a successful write, so Recipe_Dataset_Accepted is raised only then.
    ''' </summary>
    Private Sub SaveData()
        Dim bSend As Boolean = False
        If dsRecipe.GetXml <> dsRecipe_Original.GetXml Then
            ' The red colour set by SetDirty on a ConstraintException is the only gate on name
            ' validity here.
            If txtName.BackColor.Equals(SystemColors.Window) Then
                bSend = True
                If sDataPath.ToUpper.StartsWith("HTTP") Then
                    'for now we have no means of appending to endpoint data
                    Dim oUri As New Uri(sDataPath)
                    Dim sHost As String = oUri.Host
                    Dim sPort As String = oUri.Port
                    Dim sTempFile As String = IO.Path.GetTempFileName
                    ' The dataset is written to a temporary file, and that file is wrapped for the
                    ' PutFile call.
                    dsRecipe.WriteXml(sTempFile)
                    Dim oPS As New BeltaDorFile(sTempFile)
                    oPS.Name = "Recipe.xml"
                    ' Only scheme, host and port are taken from sDataPath, so any path in it is
                    ' dropped. The wrapped file goes base64-encoded in the query string, and
                    ' ReadXml performs the GET and parses the reply.
                    Dim sCommand As String = oUri.Scheme & "://" & sHost & ":" & sPort & "/PutFile?File=" & AlveZa.Global.Functions.SerializeToBase64(oPS)
                    Dim dsResponse As New DataSet
                    Try
                        dsResponse.ReadXml(sCommand)
                        ' ResponseStatus 1 means success, and only then does the snapshot move
                        ' forward. Any other value shows ObjectData and leaves the form dirty.
                        If dsResponse.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                            dsRecipe_Original = dsRecipe.Copy()
                        Else
                            MsgBox("Failed to write Recipe Dataset: " & dsResponse.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                            bSend = False
                        End If
                    Catch ex As Exception
                        MsgBox("Failed to write Recipe Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                        bSend = False
                    End Try
                    ' The temporary file is deleted whether or not the request succeeded, and a
                    ' failed delete is ignored.
                    Try
                        IO.File.Delete(sTempFile)
                    Catch exDeleteTempFile As Exception
                    End Try
                Else
                    'in HMI we want backup behavior when running in local mode, since not all sites configured for SQL Sync
                    Try
                        ' The previous snapshot is passed along with the new data. A failure
                        ' aborts before the snapshot changes and before the event is raised.
                        AlveZa.Global.Functions.WriteDatasetWithBackup(sDataPath, "Recipe.xml", dsRecipe, dsRecipe_Original)
                    Catch exBackupDSET As Exception
                        MsgBox("Operation Aborted, Error saving Recipe Backup Data: " & exBackupDSET.Message & vbCrLf & vbCrLf & exBackupDSET.StackTrace)
                        Exit Sub
                    End Try
                    ' Updated only after a successful local write, which is what lets FormClosing
                    ' detect a failed save.
                    dsRecipe_Original = dsRecipe.Copy
                End If
            End If
        End If
        ' Also skipped when nothing changed, so saving with no edits raises no event.
        If bSend Then RaiseEvent Recipe_Dataset_Accepted(Me, dsRecipe, sDataPath)
    End Sub

    Private Sub mnuAddRecipe_Click(sender As Object, e As EventArgs) Handles mnuAddRecipe.Click
        AddRecipe()
    End Sub

    Private Sub mnuDeleteRecipe_Click(sender As Object, e As EventArgs) Handles mnuDeleteRecipe.Click
        DeleteRecipe()
    End Sub

    ''' <summary>
    ''' Removes the selected RECIPE row and its list item. The row is removed with Rows.Remove, so
    ''' it leaves the XML at once, like fields do in DeleteFields.
    ''' </summary>
    Private Sub DeleteRecipe()
        If lvRecipe.SelectedItems.Count = 1 Then
            Dim dr As DataRow = lvRecipe.SelectedItems.Item(0).Tag
            ' The row is removed through its own table reference. This works however the table's
            ' name is cased in the lookups elsewhere.
            dr.Table.Rows.Remove(dr)
            lvRecipe.Items.Remove(lvRecipe.SelectedItems.Item(0))
        End If
    End Sub

    Private Sub cmdDeleteRecipe_Click(sender As Object, e As EventArgs) Handles cmdDeleteRecipe.Click
        DeleteRecipe()
    End Sub

    Private Sub cmdQuickXAML_Click(sender As Object, e As EventArgs) Handles cmdQuickXAML.Click
        If lvRecipe.SelectedItems.Count <> 1 Then Exit Sub
        Dim sb As New Text.StringBuilder("")
        'id of current recipe
        Dim sRecipeId As String = CType(lvRecipe.SelectedItems.Item(0).Tag, DataRow)("RECIPE_Id").ToString

        'we build the big grid here
        ''''GET FIELDS IN THIS THIS RECIPE
        Dim drRecipeFields() As DataRow = dsRecipe.Tables("RecipeField").Select("RECIPE_Id=" & sRecipeId)
        ' Builds a three-column grid: two content columns with a GridPad gap between them. Row 0
        ' holds the model box, and each later pair of rows is a pad row followed by a content row.
        sb.Append("<Grid Margin=""0,0,6,0"">
                    <Grid.ColumnDefinitions>
                        <ColumnDefinition Width=""1*"" MinWidth=""240""/>
                        <ColumnDefinition Width=""{StaticResource GridPad}"" />
                        <ColumnDefinition Width=""1*"" MinWidth=""240""/>
                    </Grid.ColumnDefinitions>
                    <Grid.RowDefinitions>
                        <RowDefinition Height=""Auto""/>" & vbCr)
        ' CInt rounds to even, and the loop bound is inclusive. Example: 6 fields give 6/4 = 1.5,
        ' rounded to 2, so three pad/content pairs; 5 fields give 1.25, rounded to 1, so two
        ' pairs. Each content row takes two boxes of two fields, which is four fields.
        For a As Integer = 0 To CInt(drRecipeFields.Length / 4)
            sb.Append("                        <RowDefinition Height=""{StaticResource GridPad}"" /> 
                        <RowDefinition Height=""Auto""/>" & vbCr)
        Next
        sb.Append("
                    </Grid.RowDefinitions>")

        sb.Append("
					 <Border Style=""{StaticResource StackPanelBorder}"" Grid.Row=""0"" Grid.Column=""0"" Grid.ColumnSpan=""3"">
                       <StackPanel Background=""LightGray"" Style=""{DynamicResource PresetStackPanelStyle}"">
                           <Label Content=""Model Number"" Style=""{DynamicResource ResourceKey=LabelStyle2}""/>
                           <TextBox  x:Name=""ModelNumber"" MaxWidth=""480""  />
                           <Label Content=""Model Description"" />
                           <TextBox x:Name=""ModelDesc"" TextWrapping=""Wrap"" Height=""50"" MaxWidth=""480""/>
                       </StackPanel>
					 </Border>")

        'Generated from Recipe Fields+digits
        Dim bBoxWasStarted As Boolean = False
        Dim iCountRecipeFields As Integer = 0
        Dim iGridRowNumber As Integer = 2
        Dim irepeating As Integer = 0
        Dim metronome As Integer = 1

        For Each drRecipeField In drRecipeFields
            ' Fields whose source contains "::", such as ENVIRONMENT:: sources, are left out and
            ' do not advance the count, so the pairing below counts only table-sourced fields.
            If drRecipeField("Source").ToString.Contains("::") Then Continue For
            ' A box opens on each even count and closes on each odd count, so every box holds two
            ' fields.
            If iCountRecipeFields Mod 2 = 0 Then
                bBoxWasStarted = True
                sb.Append("
					 <Border Style=""{StaticResource StackPanelBorder}"" Grid.Row=""" & iGridRowNumber & """ Grid.Column=""" & irepeating & """>
                       <StackPanel Background=""LightGray"" Style=""{DynamicResource PresetStackPanelStyle}"" >" & vbCr & "                           <Label Content=""-Group Label-"" Style=""{DynamicResource ResourceKey=LabelStyle2}""/>")
                ' The placement written above uses the values from before this update. Trace: the
                ' first box goes to row 2, column 0, then metronome becomes 2 and the column 2.
                ' The second box goes to row 2, column 2, then metronome becomes 3, the row 4 and
                ' the column 0.
                metronome += 1
                If metronome Mod 2 <> 0 Then
                    iGridRowNumber += 2
                    irepeating = 0
                Else
                    irepeating = 2
                End If
            End If

            sb.Append(vbCrLf)
            ' The label is named "lbl" plus the source field and the text box is named after the
            ' source itself. Sources must therefore be valid XAML names and unique within the
            ' recipe.
            sb.Append("                           <Label x:Name=""lbl" & drRecipeField("Source") & Chr(34) & " Content=" & Chr(34) & drRecipeField("Display") & Chr(34) & " />")
            sb.Append(vbCrLf)
            sb.Append("                           <TextBox Height=""25"" x:Name=""" & drRecipeField("Source") & Chr(34) & " />")

            If iCountRecipeFields Mod 2 = 1 Then
                bBoxWasStarted = False
                sb.Append("
                       </StackPanel>
					 </Border>")
            End If

            iCountRecipeFields += 1
        Next

        ' An odd number of included fields leaves the last box open, and it is closed here.
        If bBoxWasStarted Then
            sb.Append("
                    </StackPanel>
					 </Border>")
        End If
        sb.Append("
</Grid>")

        ' The template is a full recipe screen with resources, overlays, a recipe list and menus.
        ' The generated grid is inserted where %%QUICKXAML%% stands, inside the ScrollViewer.
        Dim sHack As String = Replace("<Grid xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/presentation"" xmlns:System=""clr-namespace:System;assembly=mscorlib""
                                xmlns:local=""clr-namespace:WelriVio;assembly=WelriVio"" xmlns:x=""http://schemas.microsoft.com/winfx/2006/xaml"" x:Name=""RecipeForm"" KeyboardNavigation.TabNavigation=""Cycle"">

       <!-- tkeller this Is where we define the look And feel settings for all the auto-generated fields, code reuse in wpf :pfft: -->
       <Grid.Resources>
            <Thickness x:Key=""controlPad"">3,0,3,0</Thickness>
            <Thickness x:Key=""textboxPad"">3,1,3,1</Thickness>
            <GridLength x:Key=""GridPad"">4</GridLength>
            <Style TargetType=""StackPanel"" x:Key=""PresetStackPanelStyle"">
                <Style.Resources>
                    <Style TargetType=""StackPanel"">
                        <Setter Property=""Margin"" Value=""{DynamicResource controlPad}""/>
                    </Style>
                    <Style TargetType=""{x:Type TextBox}"" >
                        <Setter Property=""Margin"" Value=""{DynamicResource textboxPad}""/>
                        <Setter Property=""TextAlignment"" Value=""Center"" />
                        <Setter Property=""FontSize"" Value=""16"" />
                        <Setter Property=""FontWeight"" Value=""Bold"" />
                        <Setter Property=""Padding"" Value=""2"" />
                        <Setter Property=""MaxWidth"" Value=""225"" />
                    </Style>
                    <Style TargetType=""{x:Type ComboBox}"" >
                        <Setter Property=""Margin"" Value=""{DynamicResource textboxPad}"" />
                        <Setter Property=""HorizontalContentAlignment"" Value=""Center"" />
                        <Setter Property=""FontSize"" Value=""16"" />
                        <Setter Property=""FontWeight"" Value=""Bold"" />
                        <Setter Property=""Padding"" Value=""2"" />
                        <Setter Property=""MaxWidth"" Value=""225"" />
                    </Style>
                    <Style TargetType=""{x:Type Label}"" x:Key=""LabelStyle1"">
                        <Setter Property=""Margin"" Value=""{StaticResource controlPad}""/>
                        <Setter Property=""HorizontalAlignment"" Value=""Center""/>
                    </Style>
                    <Style TargetType=""Label"" x:Key=""LabelStyle2"" BasedOn=""{StaticResource LabelStyle1}"">
                        <Setter Property=""FontSize"" Value=""16""/>
                        <Setter Property=""FontWeight"" Value=""Bold""/>
                    </Style>
                    <Style TargetType=""{x:Type Label}"" BasedOn=""{StaticResource LabelStyle1}""/>
                </Style.Resources>
            </Style>

                    <Style TargetType=""Border"" x:Key=""StackPanelBorder"">
                        <Setter Property=""BorderBrush"" Value=""DarkGray"" />
			             <Setter Property=""CornerRadius"" Value=""2,2,2,2"" />
			             <Setter Property=""BorderThickness"" Value=""2,2,2,2"" />
                    </Style>

<Style x:Key=""Style-TabControl-Main"" TargetType=""{x:Type TabControl}"">
			<Setter Property=""SnapsToDevicePixels"" Value=""True"" />
			<Setter Property=""Template"">
				<Setter.Value>
					<ControlTemplate TargetType=""{x:Type TabControl}"">
						<Grid>
							<Grid.RowDefinitions>
								<RowDefinition Height=""Auto"" />
								<RowDefinition Height=""*"" />
							</Grid.RowDefinitions>

							<Border>
								<UniformGrid x:Name=""HeaderPanel"" IsItemsHost=""True"" />
							</Border>

							<Border x:Name=""Border"" Grid.Row=""1"" 
										BorderThickness=""{TemplateBinding BorderThickness}""
										Background=""{TemplateBinding Background}""
										BorderBrush=""{TemplateBinding BorderBrush}"">
								<ContentPresenter x:Name=""PART_SelectedContentHost"" ContentSource=""SelectedContent"" />
							</Border>
						</Grid>
					</ControlTemplate>
				</Setter.Value>
			</Setter>
		</Style>

        </Grid.Resources>
        <!--Loading Animation Control-->
        <local:AdornedControl x:Name=""AdoredLoader"" IsAdornerVisible=""False"">
            <local:AdornedControl.AdornerContent>
                <Grid x:Name=""OverlayGrid"" Opacity="".7"" Background=""Gainsboro"">
                    <local:LoadingAnimation x:Name=""WaitWheel"" Height=""200"" Width=""200"" WaitingMessage=""Loading""></local:LoadingAnimation>
                </Grid>
            </local:AdornedControl.AdornerContent>
        </local:AdornedControl>
        <!--""No Recipe"" Overlay Message, Should Be Rolled Into ""Messagbox"" overlay when that's working properly-->
        <local:AdornedControl x:Name=""NoRecipeOverlay"" IsAdornerVisible=""False"">
            <local:AdornedControl.AdornerContent>
                <Grid Margin=""0,20,0,0"" Background=""Gainsboro"">
                    <TextBlock Width=""350"" Height=""200"" TextWrapping=""Wrap"" Text=""There are currently no recipes, use the 'Recipe --> New' menu item to create a new one."" FontWeight=""Bold"" FontSize=""24"" />
                </Grid>
            </local:AdornedControl.AdornerContent>
        </local:AdornedControl>
        <!--""Message box"" Overlay Control, The way the HMI Implements this, message boxes are sometimes not ""Top Level"", causing them to lock the application-->
        <local:AdornedControl x:Name=""MessageBox"" IsAdornerVisible=""False"">
            <local:AdornedControl.AdornerContent>
                <Grid Margin=""5,5,5,5"" HorizontalAlignment=""Center"" VerticalAlignment=""Center"">
                    <Border Name=""outerborder"" CornerRadius=""5"" BorderBrush=""DarkGray"" BorderThickness=""3,3,0,0"" >
                        <Border Name=""innerborder""  CornerRadius=""5"" BorderBrush=""Black"" BorderThickness=""0,0,3,3"">
                            <StackPanel Orientation=""Vertical"" Background=""Gainsboro"" HorizontalAlignment=""Center"" VerticalAlignment=""Center"" >
                                <Border  Name=""mask""  CornerRadius=""1"" BorderBrush=""White"" BorderThickness=""1,1,2,1"" >
                                    <Label x:Name=""MessagboxPaneTitle"" Foreground=""White"" Content=""Do Something?"" Padding=""5"" FontWeight=""Bold"" RenderTransformOrigin=""0.5,0.5"">
                                        <Label.Background>
                                            <LinearGradientBrush EndPoint=""0.8,0.2"" StartPoint=""0.2,1"" SpreadMethod=""Reflect"">
                                                <LinearGradientBrush.RelativeTransform>                                                    <TransformGroup>
                                                        <ScaleTransform CenterY=""0.5"" CenterX=""0.5"" ScaleY=""1"" ScaleX=""1""/>
                                                        <SkewTransform AngleY=""0"" AngleX=""3"" CenterY=""0.5"" CenterX=""0.5""/>
                                                        <RotateTransform Angle=""357.879"" CenterY=""0.5"" CenterX=""0.5""/>
                                                    </TransformGroup>
                                                </LinearGradientBrush.RelativeTransform>
                                                <GradientStop Color=""#FF6F6C8F"" Offset=""0.713""/>
                                                <GradientStop Color=""#FF1910DE"" Offset=""0.14""/>
                                            </LinearGradientBrush>
                                        </Label.Background>
                                    </Label>
                                </Border>
                                <ScrollViewer Width=""350"" MaxHeight=""500"">
                                    <TextBlock Padding=""5"" HorizontalAlignment=""Center"" x:Name=""AlertMessage"" TextWrapping=""Wrap"" Text=""This is a label."" FontWeight=""Bold"" FontSize=""14"" />
                                </ScrollViewer>
                                <StackPanel Orientation=""Vertical"" HorizontalAlignment=""Center"" Margin=""0,5,0,5"">
                                    <TextBox x:Name=""txtMessageBoxInput"" Width=""250"" Text="""" Visibility=""Hidden""/>
                                    <StackPanel Orientation=""Horizontal"" HorizontalAlignment=""Center"" Margin=""0,5,0,5"">
                                        <Button x:Name=""OKButt"" Width=""75"" Content=""OK"" />
                                        <Button  Width=""75"" x:Name=""YesButt"" Content=""Yes"" />
                                        <Label Content=""   ""  Width=""25"" />
                                        <Button  Width=""75"" x:Name=""NoButt"" Content=""No"" />
                                    </StackPanel>
                                </StackPanel>
                            </StackPanel>
                        </Border>
                    </Border>
                </Grid>
            </local:AdornedControl.AdornerContent>
        </local:AdornedControl>
            <!-- if you want to have a tab panel for wrap it around this scroll viewer, probably -->
            <ScrollViewer VerticalScrollBarVisibility=""Auto"" Margin=""250,60,0,55"" MaxHeight=""550"" VerticalAlignment=""Top"" >
		%%QUICKXAML%%
            </ScrollViewer>


        <Label HorizontalContentAlignment=""Center""  Content=""Recipe Configuration"" HorizontalAlignment=""Left"" Height=""38"" Margin=""246,29,0,0"" VerticalAlignment=""Top"" Width=""513"" FontWeight=""Bold"" FontSize=""16"" />

        <ListBox x:Name=""lstRecipes"" HorizontalAlignment=""Left"" Height=""393"" Margin=""6,58,0,0"" VerticalAlignment=""Top"" Width=""235"" BorderThickness=""3,3,2,2"" BorderBrush=""DarkGray"">
            <ListBox.ContextMenu>
                <ContextMenu x:Name=""lstRecipesMenuContext"">
                    <MenuItem Header=""_New"" x:Name=""NewRecipeMenuItemContext""></MenuItem>
                    <MenuItem Header=""_Copy"" x:Name=""CopyRecipeMenuItemContext""/>
                    <MenuItem Header=""_Delete"" x:Name=""DeleteRecipeMenuItemContext""></MenuItem>
                    <MenuItem Header=""Set _Global Preset"" x:Name=""GlobalPresetRecipeItemContext""></MenuItem>
                    <MenuItem Header=""_Update Several Models"" x:Name=""UpdateMultipleRecipeItemContext""/>
                </ContextMenu>
            </ListBox.ContextMenu>
        </ListBox>

        <StackPanel Margin=""10,453,0,0"" Height=""125"" Width=""235"" HorizontalAlignment=""Left"" VerticalAlignment=""Top"" >
			<StackPanel Orientation=""Horizontal"" >
				<Button IsTabStop=""False"" x:Name=""cmdSearch"" Content=""Search"" Width=""72"" Height=""23"" VerticalAlignment=""Top"" HorizontalAlignment=""Left"" Margin=""0,3,3,0"" />
				<TextBox IsTabStop=""False"" HorizontalAlignment=""Left"" VerticalAlignment=""Top"" x:Name=""txtSearch"" Height=""23"" TextWrapping=""Wrap""  Width=""134"" Margin=""0,3,3,0""/>	
				<Button IsTabStop=""False"" x:Name=""cmdClearSearch"" Content=""X"" Width=""17""  VerticalAlignment=""Top"" HorizontalAlignment=""Left""  Height=""23"" FontWeight=""Bold"" Foreground=""#FFF90218"" Margin=""0,3,3,0""/>	
			</StackPanel>
			<StackPanel Orientation=""Horizontal"">
				<Button IsTabStop=""False"" x:Name=""cmdPrevious"" Content=""&lt;"" RenderTransformOrigin=""-0.147,0.95"" Height=""23"" VerticalAlignment=""Top"" HorizontalAlignment=""Left"" Width=""33"" Margin=""0,3,3,0"" />
				<TextBox IsTabStop=""False"" x:Name=""txtCurrentDataPosition"" HorizontalAlignment=""Left"" TextAlignment=""Center"" TextWrapping=""Wrap"" Width=""97"" RenderTransformOrigin=""2.632,-6.174"" Height=""23"" VerticalAlignment=""Top"" Margin=""0,3,3,0"" />
				<Button IsTabStop=""False"" x:Name=""cmdNext"" Content=""&gt;"" HorizontalAlignment=""Left"" VerticalAlignment=""Top"" Width=""33"" RenderTransformOrigin=""-0.147,0.95"" Height=""23"" Margin=""0,3,3,0"" />
				<Button IsTabStop=""False"" x:Name=""cmdSave"" Content=""Save"" HorizontalAlignment=""Left""  VerticalAlignment=""Top"" Width=""57"" RenderTransformOrigin=""-0.147,0.95"" Height=""23"" Margin=""0,3,3,0"" />
			</StackPanel>
			<CheckBox IsTabStop=""False"" x:Name=""chkSister"" Content=""Propagate Change To Sister Systems"" Visibility=""Collapsed"" Margin=""3,3,3,3"" />
			<Button IsTabStop=""False"" x:Name=""cmdAbortMulti"" Content=""Exit Multi-Update"" Visibility=""Hidden"" Height=""23"" Margin=""3,3,3,3"" />
		</StackPanel>
	    <Label IsTabStop=""False"" HorizontalContentAlignment=""Center""  Content=""Available Recipes"" HorizontalAlignment=""Left"" Height=""38"" Margin=""38,29,0,0"" VerticalAlignment=""Top"" Width=""168"" FontWeight=""Bold"" FontSize=""16"" />


	<Menu IsMainMenu=""True"" Margin=""0,0,0,0"" Height=""20"" VerticalAlignment=""Top"" IsTabStop=""False"" TabIndex=""1000"">
		<MenuItem Header=""_Recipe"">
			<MenuItem Header=""_New"" x:Name=""NewRecipeMenuItem""/>
			<MenuItem Header=""_Copy"" x:Name=""CopyRecipeMenuItem""/>
			<MenuItem Header=""_Delete"" x:Name=""DeleteRecipeMenuItem""/>
			<Separator />
			<MenuItem Header=""Set _Global Preset"" x:Name=""GlobalPresetRecipeItem""/>
			<MenuItem Header=""_Update Several Models"" x:Name=""UpdateMultipleRecipeItem""/>
			<Separator x:Name=""SisterSystemSeperator"" Visibility=""Collapsed"" />
			<MenuItem Header=""Propagate To Sister Systems"" x:Name=""PropagateToSisterSystems"" Visibility=""Collapsed"" />		</MenuItem>
	</Menu>
</Grid>", "%%QUICKXAML%%", sb.ToString)
        Dim sFileName As String = ""
        ' Remote data paths cannot take a local file, so a temporary file is used. Local paths get
        ' QuickXAML.txt, which overwrites the previous output.
        If sDataPath.ToUpper.StartsWith("HTTP") Then
            sFileName = IO.Path.GetTempFileName
        Else
            sFileName = sDataPath & "QuickXAML.txt"
        End If
        IO.File.WriteAllText(sFileName, sHack)
        ' The output is only opened in Notepad for copying. Nothing is written into the recipe or
        ' its XAMLFile.
        Shell("Notepad.exe " & sFileName, AppWinStyle.MaximizedFocus)
    End Sub

    Private Sub mnuCopyRecipe_Click(sender As Object, e As EventArgs) Handles mnuCopyRecipe.Click
        If lvRecipe.SelectedItems.Count <> 1 Then Exit Sub
        Dim drRecipeFields() As DataRow = dsRecipe.Tables("RecipeField").Select("RECIPE_Id=" & CType(lvRecipe.SelectedItems.Item(0).Tag, DataRow)("RECIPE_Id"))
        'This is a litle interesting, yeah, you gotta figure out what ple is asking for, but I'll go you the nice message, 
        'and you can just assign the different textbox values after
        Dim sTagBase As String = ""
        ' Asks about each field's destination in order until the user answers Yes. Answering No to
        ' all of them aborts the copy.
        For Each dr As DataRow In drRecipeFields
            If MsgBox("Use This Tag as Replacement Source?" & vbCrLf & vbCrLf & dr("Destination"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                sTagBase = dr("Destination")
                Exit For
            End If
        Next
        If sTagBase = "" Then
            MsgBox("No tag base chosen, copy aborted.", MsgBoxStyle.Information, "Tag Base Required")
            Exit Sub
        End If
        ' InputBox returns "" both on Cancel and on an empty entry, and both abort the copy.
        Dim sReplaceThis As String = InputBox("Edit Tag Base to create Replace Search Pattern:", "Select What to Replace", sTagBase)
        If sReplaceThis = "" Then
            MsgBox("No replacement pattern selected, copy aborted.", MsgBoxStyle.Information, "Replace String Required")
            Exit Sub
        End If
        Dim sReplaceWith As String = InputBox("Change Replacemnt Source to show New Value", "Replace With...", sReplaceThis)
        Dim bContinue As Boolean = True
        ' Identical patterns would copy destinations unchanged, so the user is asked to confirm.
        If sReplaceThis = sReplaceWith Then
            If MsgBox("You have selected identical Source and Replace patterns, is this what you meant to do?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Create Identical Recipe?") = MsgBoxResult.No Then
                bContinue = False
            End If
        End If
        If Not bContinue Then Exit Sub
        Try
            Dim drNewRecipe As DataRow = dsRecipe.Tables("RECIPE").NewRow
            Dim drCurrentRecipe As DataRow = CType(lvRecipe.SelectedItems.Item(0).Tag, DataRow)
            ' "_Copy" is appended to Name and Display. XAMLFile is left empty, and ShowToUser is
            ' set to False below, so the copy stays hidden until it is reviewed.
            drNewRecipe("Name") = drCurrentRecipe("Name") & "_Copy"
            drNewRecipe("Display") = drCurrentRecipe("Display") & "_Copy"
            drNewRecipe("XAMLFile") = ""
            drNewRecipe("SourceTable") = drCurrentRecipe("SourceTable")
            drNewRecipe("LookupField") = drCurrentRecipe("LookupField")
            ' The replacement is plain text and applies to every occurrence. Example: replacing
            ' "Line1" with "Line2" turns "TAGGROUP::Line1::TAG::Speed" into
            ' "TAGGROUP::Line2::TAG::Speed".
            drNewRecipe("TriggerField") = Replace(drCurrentRecipe("TriggerField"), sReplaceThis, sReplaceWith)
            drNewRecipe("RequiresRevisionLogs") = drCurrentRecipe("RequiresRevisionLogs")
            drNewRecipe("ShowToUser") = False
            dsRecipe.Tables("Recipe").Rows.Add(drNewRecipe)
            ' AcceptChanges only resets row states. GetXml output is unaffected, so the copy still
            ' counts as an unsaved change.
            dsRecipe.AcceptChanges()
            'For new reicpe, do the fields
            Dim iNewRecipeId As Integer = CType(drNewRecipe("RECIPE_Id"), Integer)
            Dim drSourceFields() As DataRow = dsRecipe.Tables("RecipeField").Select("RECIPE_Id=" & drCurrentRecipe("RECIPE_Id").ToString)
            For Each drRecipeField In drSourceFields
                Dim drNewRecipeField As DataRow = dsRecipe.Tables("RecipeField").NewRow
                drNewRecipeField("RECIPE_Id") = iNewRecipeId
                drNewRecipeField("Source") = drRecipeField("Source")
                drNewRecipeField("Display") = drRecipeField("Display")
                ' Source and Display are copied as they are, and only Destination goes through the
                ' replacement.
                drNewRecipeField("Destination") = Replace(drRecipeField("Destination").ToString, sReplaceThis, sReplaceWith)
                dsRecipe.Tables("RecipeField").Rows.Add(drNewRecipeField)
            Next
            dsRecipe.AcceptChanges()
            ' SetRecipe appends the new row's item at the end. Selecting the last item then raises
            ' SelectedIndexChanged, which loads the copy's detail.
            SetRecipe(drNewRecipe)
            lvRecipe.SelectedItems.Clear()
            lvRecipe.Items(lvRecipe.Items.Count - 1).Selected = True
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Private Sub mnuVerifyDestinations_Click(sender As Object, e As EventArgs) Handles mnuVerifyDestinations.Click
        If lvRecipe.SelectedItems.Count <> 1 Then Exit Sub
        Dim dsTags As New DataSet
        dsTags.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAG"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""Source"" type=""xs:string"" />              <xs:element name=""TagType"" type=""xs:int"" />              <xs:element name=""BitPos"" type=""xs:int"" />              <xs:element name=""Alias"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""InitialValue"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        ' A remote data path is tried without the existence check, since File.Exists cannot see a
        ' URL but ReadXml can read one.
        If IO.File.Exists(sDataPath & "Tag.xml") OrElse sDataPath.ToUpper.StartsWith("HTTP") Then
            Try
                dsTags.ReadXml(sDataPath & "Tag.xml")
                ' The selection is cleared first, so afterwards exactly the suspect fields are
                ' selected. The user can then press Delete to remove them.
                lvField.SelectedItems.Clear()
                For Each lvi As ListViewItem In lvField.Items
                    ' A destination splits on "::" into TAGGROUP, group, TAG and name, and parts 1
                    ' and 3 are looked up in Tag.xml. A destination with fewer than four parts,
                    ' such as a new empty field, is selected as suspect.
                    Dim sPart() As String = Split(lvi.SubItems(1).Text, "::")
                    ' A name containing a single quote breaks the filter. The exception ends the
                    ' whole check silently through the empty Catch below.
                    If sPart.Length < 4 OrElse dsTags.Tables("TAG").Select("Name='" & sPart(3) & "' AND GroupName='" & sPart(1) & "'").Length = 0 Then
                        lvi.Selected = True
                    End If
                Next
                If lvField.SelectedItems.Count > 0 Then
                    MsgBox("Selected Items May be Invalid Tag Mappings", MsgBoxStyle.Information, "Possible Invalid Tags Detected")
                Else
                    MsgBox("Thumbs Up, All Tags appear to Exist", MsgBoxStyle.Information, "Tags Appear Correct")
                End If
            Catch ex As Exception

            End Try
        Else
            MsgBox("No Tags present to verify against.")
        End If

    End Sub

    Private Sub cmdSetText_Click(sender As Object, e As EventArgs) Handles cmdSetText.Click
        Dim sFileText As String = ""
        ' The whole path is upper-cased before the placeholder is replaced, so the placeholder
        ' matches in any case. The file system is not case-sensitive, so the path still resolves.
        Dim sFullPath As String = txtXAMLFile.Text.ToUpper.Replace("%%SPECIAL::CONFIGURATIONDATAPATH%%", sDataPath)
        ' The path is tried as given, which covers absolute paths and paths relative to the
        ' working directory. Only then is it tried with sDataPath in front.
        If IO.File.Exists(sFullPath) Then
            sFileText = IO.File.ReadAllText(sFullPath)
        Else
            sFullPath = sDataPath & sFullPath
            If IO.File.Exists(sFullPath) Then
                sFileText = IO.File.ReadAllText(sFullPath)
            Else
                MsgBox("Unable to find XAML file in Base or Config folders. Check it.")
            End If

        End If
        ' The editor opens even when no file was found, starting with empty text. Accepting it
        ' then creates the file through SetXAMLText.
        Dim frmViewEdit As New Tools_TextReceiver
        AddHandler frmViewEdit.TextAccepted, AddressOf SetXAMLText
        frmViewEdit.DisplayDialog(sFileText)
    End Sub

    Private Sub SetXAMLText(sender As Object, sNewText As String)
        Dim sFileName As String = txtXAMLFile.Text.ToUpper
        ' Names starting with the placeholder or containing "CONFIG" are used as they are.
        ' Anything else gets sDataPath in front, so "Recipe1.xml" is written to sDataPath &
        ' "RECIPE1.XML".
        If Not sFileName.StartsWith("%%SPECIAL::CONFIGURATIONDATAPATH%%") AndAlso Not sFileName.Contains("CONFIG") Then
            sFileName = sDataPath & sFileName
        End If
        ' The placeholder is resolved after the prefix decision, so a placeholder path is not
        ' prefixed twice.
        IO.File.WriteAllText(Replace(sFileName, "%%SPECIAL::CONFIGURATIONDATAPATH%%", sDataPath), sNewText)
    End Sub

    Private Sub mnuReplaceErase_Click(sender As Object, e As EventArgs) Handles mnuReplaceErase.Click
        If lvRecipe.SelectedItems.Count <> 1 Then Exit Sub
        ' An empty search text returns at once, because replacing "" is not meaningful.
        Dim sReplace As String = InputBox("Enter text to remove or replace in descriptions.", "Replace")
        If sReplace = "" Then Exit Sub
        Dim sWith As String = InputBox("Enter replacement text, leave blank for removal.")
        For Each lvi As ListViewItem In lvField.Items
            Dim dr As DataRow = lvi.Tag
            Dim sDisp As String = dr("Display")
            ' An empty replacement removes the text, and Trim drops the spaces left behind.
            ' Example: removing "Line1" from "Line1 Speed" gives "Speed".
            sDisp = Trim(Replace(sDisp, sReplace, sWith))
            ' The row is edited through the item's Tag, so the change reaches the dataset and
            ' counts as unsaved.
            dr("Display") = sDisp
            lvi.SubItems(2).Text = sDisp
        Next

    End Sub

    Private Sub ViewBtn_Click(sender As Object, e As EventArgs) Handles ViewBtn.Click
        Try
            Dim frm As New Form
            Dim gr As New System.Windows.Controls.Grid
            Dim eh As New System.Windows.Forms.Integration.ElementHost
            ' The placeholder is resolved as in cmdSetText, but the name is not tried under
            ' sDataPath, so a relative name resolves against the working directory.
            Dim xamlfile As String = Replace(txtXAMLFile.Text.ToUpper, "%%SPECIAL::CONFIGURATIONDATAPATH%%", sDataPath)
            eh.AutoSize = True
            ' TryCast gives Nothing when the XAML root is not a Grid, and the host then shows
            ' nothing. Parse errors go to the Catch and are shown.
            gr = TryCast(System.Windows.Markup.XamlReader.Parse(IO.File.ReadAllText(xamlfile)), System.Windows.Controls.Grid)
            eh.Child = gr
            frm.Controls.Add(eh)
            ' The frame sizes are measured on the new form as the difference between its outer and
            ' client sizes. They are added to the host's size so the client area fits the content.
            Dim titlebarHeight As Integer = frm.Height - frm.ClientRectangle.Height
            Dim borderWidth As Integer = frm.Width - frm.ClientRectangle.Width
            Dim heigt As Integer = eh.Height + titlebarHeight
            Dim widt As Integer = eh.Width + borderWidth
            MsgBox(heigt & " " & widt)
            frm.Size = New Size(widt, heigt)
            frm.Show()
        Catch ex As Exception
            MsgBox(ex.Message & " " & ex.StackTrace)
        End Try
    End Sub

    Private Sub ValidateRecipeFields()
        For Each lvi As ListViewItem In lvField.Items
            Dim liSource As ListViewItem.ListViewSubItem = lvi.SubItems(0)
            Dim liDestination As ListViewItem.ListViewSubItem = lvi.SubItems(1)
            Try
                ' parse is invoked on the source and destination text of every listed field. Any
                ' exception is swallowed, so the run has no visible result here.
                AdministrationPrintCondition.parse.Invoke(liSource.Text)
            Catch ex As Exception
            End Try
            Try
                AdministrationPrintCondition.parse.Invoke(liDestination.Text)
            Catch ex As Exception
            End Try
        Next
    End Sub

#Region "TableChanged"
    ''' <summary>
    ''' Shares cboTable.SelectedIndexChanged with SetDirty, so both run on each change. This one
    ''' reloads the lookup-field combo for the new table and rebuilds the trigger combo from the
    ''' recipe's fields.
    ''' </summary>
    Private Sub TableChanged(sender As Object, e As EventArgs) Handles cboTable.SelectedIndexChanged
        If Not bChangingForm Then

            Dim dsTables As New DataSet
            dsTables.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//Table"" />
              <xs:field xpath=""Name"" />
              </xs:unique> </xs:element></xs:schema>"))
            dsTables.ReadXml(sDataPath & "Table.xml")
            ' The chosen table must exist in Table.xml; otherwise drTable(0) throws out of the
            ' handler.
            Dim drTable As DataRow() = dsTables.Tables("Table").Select("Name='" & CType(cboTable.SelectedItem, ObjectComboItem).Value & "'")
            Dim drFields As DataRow() = dsTables.Tables("Field").Select("Table_Id=" & drTable(0)("Table_Id").ToString)

            AlveZa.Global.Functions.FillObjectCombo(cboLookupField, drFields, "")
            ' Needs a selected recipe. User changes reach here only while the detail panel is
            ' enabled, which happens only for a single selection.
            AlveZa.Global.Functions.FillObjectCombo(cboTriggerField, dsRecipe.Tables("RecipeField").Select("RECIPE_Id=" & CType(lvRecipe.SelectedItems.Item(0).Tag, DataRow)("RECIPE_Id")), "")
            bChangingForm = False
        End If

        ' Runs whether or not the flag was set, so programmatic changes during SetRecipeDetail
        ' also update the stored index.
        If previousIndex < 0 Then
            previousIndex += 1
        Else
            previousIndex = cboTable.SelectedIndex
        End If


    End Sub
#End Region


End Class
