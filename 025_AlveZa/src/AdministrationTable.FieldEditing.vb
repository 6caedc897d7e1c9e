' Adds, edits, deletes and moves the fields of the table selected in lvTable, where each field is
' a row of the "Field" table in dsTableDataset and each list item's Tag holds its DataRow. New or
' edited rows go through HandleFieldUpdate, which adds the row once, calls SetField, then checks
' Recipe.xml for recipes built on the selected table and, if the user agrees, copies a changed
' Display into the recipe field and its XAML label. Menu commands insert preset groups of fields
' through the same handler. Moving fields to the environment turns them into ENVIRONMENTITEM rows,
' repoints matching recipe fields, deletes the fields, then saves both datasets along with copies
' taken before the change. When sDataPath starts with "HTTP", files are read by URL and written
' through a PutFile request; otherwise they are local files.
Imports AlveZa.Global.Functions
Imports System.IO
Imports System.Xml

Partial Public Class AdministrationTable
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a row with NewRow, so it stays detached from the Field table until something adds it,
    ''' as HandleFieldUpdate does. Callers must make sure a table is selected, because the Table_Id
    ''' comes from SelectedItems(0).
    ''' </summary>
    Private Sub AddField()
        Dim newRow As DataRow

        newRow = dsTableDataset.Tables("Field").NewRow
        newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
        newRow("Display") = "New Field"
        newRow("Name") = "NewField"
        EditField(newRow)
    End Sub
    ''' <summary>
    ''' Serves both new rows and rows that are already in the table: it adds the row only if it is
    ''' missing, and then refreshes and validates the row either way.
    ''' </summary>
    Private Sub HandleFieldUpdate(sender As Object, dr As DataRow)
        Dim bExists As Boolean = False
        ' Matches by reference with Is, not by value, so a second row with identical values is
        ' still added as a new field.
        For nIndex As Int32 = 0 To dsTableDataset.Tables("Field").Rows.Count - 1
            If dsTableDataset.Tables("Field").Rows(nIndex) Is dr Then
                bExists = True
                Exit For
            End If
        Next
        If Not bExists Then
            dsTableDataset.Tables("Field").Rows.Add(dr)
        End If

        SetField(dr)
        ValidateRecipeField(dr)

        ' The preset menus pass Nothing and no form is closed. Any other sender must be a Form, or
        ' CType throws.
        If Not sender Is Nothing Then
            CType(sender, Form).Close()
        End If
    End Sub
    ''' <summary>
    ''' Finds every recipe whose SourceTable equals the selected table's Name. For each one, it
    ''' takes the RecipeField whose Source equals the field's Name, and if that field's Display
    ''' differs, it offers to copy the new Display into Recipe.xml and into the recipe's XAML form.
    ''' </summary>
    Private Sub ValidateRecipeField(dr As DataRow)
        Dim sTableName As String
        Dim dsRecipe As DataSet
        Dim dsOldSnapshot As DataSet
        Dim drRecipe As DataRow
        Dim drRecipes() As DataRow, drRecipeFields() As DataRow

        sTableName = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Name")

        dsRecipe = New DataSet
        Try
            ' RecipeField is nested inside RECIPE, so the DataSet adds a RECIPE_Id column that
            ' links each RecipeField row to its recipe. The Select on the RecipeField table below
            ' relies on that column.
            dsRecipe.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""RECIPES"">    <xs:complexType>      <xs:sequence>        <xs:element name=""RECIPE"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""ShowToUser"" type=""xs:boolean"" />              <xs:element name=""SourceTable"" type=""xs:string"" />              <xs:element name=""KeyComponentMaster"" minOccurs=""0"" type=""xs:string"" />              <xs:element name=""LookupField"" type=""xs:string"" />              <xs:element name=""XAMLFile"" type=""xs:string"" />              <xs:element name=""TriggerField"" type=""xs:string"" />              <xs:element name=""RequiresRevisionLogs"" minOccurs=""0"" type=""xs:boolean"" />              <xs:element name=""RecipeField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Source"" type=""xs:string"" />                    <xs:element name=""Destination"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "            <xs:selector xpath="".//RECIPE"" />" & vbCrLf & "            <xs:field xpath=""Name"" />" & vbCrLf & "            </xs:unique>  </xs:element></xs:schema>"))
            dsRecipe.ReadXml(sDataPath & "Recipe.xml")
        Catch ex As Exception
            ' Any read failure ends validation. For a local path with no Recipe.xml, the empty
            ' schema-only dataset is written out to create the file. A failure on an HTTP path, or
            ' on an existing local file, only shows a message.
            If Not sDataPath.ToUpper.StartsWith("HTTP") AndAlso Not File.Exists(sDataPath & "Recipe.xml") Then
                dsRecipe.WriteXml(sDataPath & "Recipe.xml")
            Else
                MsgBox("There was an error validating recipes.")
            End If
            Return
        End Try

        drRecipes = dsRecipe.Tables("RECIPE").Select("SourceTable='" & sTableName & "'")
        For Each drRecipe In drRecipes
            drRecipeFields = dsRecipe.Tables("RecipeField").Select("Source='" & dr("Name") & "' AND RECIPE_Id=" & drRecipe("RECIPE_Id"))
            ' Only exactly one matching recipe field is handled. Zero or several matches for a
            ' recipe are passed over without a prompt.
            If drRecipeFields.Length = 1 Then
                If drRecipeFields(0)("Display") <> dr("Display") Then
                    If MsgBox("The field '" & dr("Display") & "' is used in Recipe '" & drRecipe("Display") & "' with the description '" & drRecipeFields(0)("Display") & "'" & vbCrLf & vbCrLf & "Would you like to update the recipe description as well?", vbYesNo, "Display Discrepency") = MsgBoxResult.Yes Then
                        ' The copy is taken before Display is changed, so WriteDatasetWithBackup
                        ' receives the state from before the edit.
                        dsOldSnapshot = dsRecipe.Copy
                        drRecipeFields(0)("Display") = dr("Display")

                        If Not sDataPath.ToUpper.StartsWith("HTTP") Then
                            WriteDatasetWithBackup(sDataPath, "Recipe.xml", dsRecipe, dsOldSnapshot)
                        Else
                            ' Remote write: the dataset goes to a temp file, which is wrapped in a
                            ' BeltaDorFile named "Recipe.xml".
                            Dim oUri As Uri, sHost As String, nPort As String, sTempFile As String, oTempData As BeltaDorFile, sURL As String, dsReturn As DataSet
                            oUri = New Uri(sDataPath)
                            sHost = oUri.Host
                            nPort = oUri.Port
                            sTempFile = System.IO.Path.GetTempFileName()
                            dsRecipe.WriteXml(sTempFile)
                            oTempData = New BeltaDorFile(sTempFile)
                            oTempData.Name = "Recipe.xml"
                            sURL = oUri.Scheme & "://" & sHost & ":" & nPort & "/PutFile?File=" & SerializeToBase64(oTempData)
                            dsReturn = New DataSet
                            Try
                                dsReturn.ReadXml(sURL)
                                ' The reply is read as a DataSet. A ResponseStatus of 1 in its
                                ' first row counts as success; any other value shows the reply's
                                ' ObjectData as the error.
                                If dsReturn.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                                    dsOldSnapshot = dsRecipe.Copy
                                Else
                                    MsgBox("Failed to write Recipe Dataset: " & dsReturn.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                                End If
                            Catch oEx As Exception
                                MsgBox("Failed to write Recipe Dataset: " & oEx.Message, MsgBoxStyle.Exclamation, "Write Failure")
                            End Try

                            ' The temp file is removed after success or failure alike, and a
                            ' failed delete is ignored.
                            Try
                                File.Delete(sTempFile)
                            Catch ex2 As Exception

                            End Try
                        End If

                        ' This runs after the write attempt whatever its result. The recipe
                        ' field's Source, which equals the field Name, selects which label to
                        ' change.
                        ValidateRecipeForm(drRecipe, drRecipeFields(0), dr("Display"))
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works only on recipes with ShowToUser set. It loads the recipe's XAML file, finds the
    ''' attribute x:Name = "lbl" plus Source, and sets the Content attribute of the same element to
    ''' the new display text.
    ''' </summary>
    Private Sub ValidateRecipeForm(drRecipe As DataRow, drField As DataRow, sNewDisplay As String)
        Dim sXAMLFile As String, xmlDoc As XmlDocument, lblNode As XmlNode
        If CBool(drRecipe("ShowToUser")) Then
            sXAMLFile = drRecipe("XAMLFile")
            If Not sXAMLFile.ToUpper.StartsWith("HTTP") Then
                ' The path is upper-cased before the placeholder is replaced, so the token matches
                ' in any letter case, and the whole path is upper-case when it is loaded and
                ' saved.
                sXAMLFile = Replace(sXAMLFile.ToUpper, "%%SPECIAL::CONFIGURATIONDATAPATH%%", sDataPath)
                Try
                    xmlDoc = New XmlDocument
                    xmlDoc.Load(sXAMLFile)

                    lblNode = FindMyNode(xmlDoc.DocumentElement, "x:Name", "lbl" & drField("Source"))
                    If lblNode IsNot Nothing Then
                        ' If the label element has no Content attribute, Attributes("Content")
                        ' returns Nothing and .Value throws; the Catch below reports that.
                        DirectCast(lblNode, XmlAttribute).OwnerElement.Attributes("Content").Value = sNewDisplay
                        xmlDoc.Save(sXAMLFile)
                    Else
                        MsgBox("Bupkis")
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message & vbCrLf & ex.StackTrace)
                End Try
            Else
                ' For an HTTP XAML path, the method only builds the combined path; no XAML is
                ' loaded or changed.
                sXAMLFile = sDataPath & sXAMLFile
            End If
        End If
    End Sub
    ''' <summary>
    ''' Depth-first search in document order. It checks the element's own attributes, then its first
    ''' child, then its next sibling, and returns the first attribute whose qualified name and value
    ''' both match. Because the name is compared with its prefix, the prefix must be written exactly
    ''' as "x:Name".
    ''' </summary>
    Private Function FindMyNode(XmlNode As XmlNode, sAttribute As String, sValue As String) As XmlNode
        Dim newNode As XmlNode = Nothing
        ' A comment node, or any node that is not an element, returns Nothing right away, so
        ' siblings that follow it are not searched.
        If Not TypeOf XmlNode Is XmlComment Then
            If TypeOf XmlNode Is XmlElement Then
                If DirectCast(XmlNode, XmlElement).HasAttributes Then
                    For Each oNode As XmlNode In DirectCast(XmlNode, XmlElement).Attributes
                        If oNode.Name = sAttribute AndAlso oNode.Value = sValue Then
                            newNode = oNode
                            Exit For
                        End If
                    Next
                End If
                ' Children are skipped when the first child is text, so elements that start with
                ' text are not searched below.
                If newNode Is Nothing AndAlso XmlNode.HasChildNodes And Not TypeOf XmlNode.FirstChild Is XmlText Then
                    newNode = FindMyNode(XmlNode.FirstChild, sAttribute, sValue)
                End If
                ' Siblings are reached by recursion, so the call depth grows with the number of
                ' siblings as well as with nesting depth.
                If newNode Is Nothing AndAlso Not IsNothing(XmlNode.NextSibling) Then
                    newNode = FindMyNode(XmlNode.NextSibling, sAttribute, sValue)
                End If
            End If
        End If

        Return newNode
    End Function

    Private Sub cmdAddField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddField.Click
        If lvTable.SelectedItems.Count = 1 Then AddField()
    End Sub
    ''' <summary>
    ''' Unlike the button, the menu also records the table's name in UpdatedTables.
    ''' </summary>
    Private Sub mnuAddField_Click(sender As Object, e As EventArgs) Handles mnuAddField.Click
        If lvTable.SelectedItems.Count = 1 Then
            AddField()
            UpdatedTables.Add(lvTable.SelectedItems(0).Text)
        End If
    End Sub
    ''' <summary>
    ''' Adds a standard set of output fields. If no identity field exists yet, it first adds an
    ''' Int64 field called DatabaseName &amp; "_ID", then adds seven fixed fields, and finally
    ''' points the serial, model and date text boxes at them.
    ''' </summary>
    Private Sub mnuGenericOutputFields_Click(sender As Object, e As EventArgs) Handles mnuGenericOutputFields.Click
        Dim newRow As DataRow, drs() As DataRow, sQuery As String, bUseUTC As Boolean
        If lvTable.SelectedItems.Count = 1 Then
            newRow = Nothing
            'First check for existance of table_ID column 
            sQuery = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("DatabaseName") & "_ID"
            drs = dsTableDataset.Tables("Field").Select("Table_Id=" & CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id") & " AND Name='" & sQuery & "'")
            bUseUTC = False
            Try
                ' If UseUTC is DBNull or not a Boolean, DirectCast throws, and bUseUTC stays
                ' False.
                bUseUTC = DirectCast(CType(lvTable.SelectedItems(0).Tag, DataRow).Item("UseUTC"), Boolean)
            Catch ex As Exception

            End Try

            If drs.Length = 0 Then
                'There is no Table_ID field yet.  Make sure there isn't an Autonumber setup somewhere in the table -- locked to output
                Dim bSkipAutonumber As Boolean = True
                ' If any item in lvFields is checked, an autonumber is taken to exist already, and
                ' no identity field is added.
                For Each lvItem As ListViewItem In lvFields.Items
                    If lvItem.Checked Then
                        bSkipAutonumber = False
                        Exit For
                    End If
                Next
                If bSkipAutonumber Then
                    newRow = dsTableDataset.Tables("Field").NewRow
                    newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
                    newRow("Display") = "Autonumber Field"
                    newRow("Name") = sQuery
                    newRow("DataType") = "System.Int64"
                    HandleFieldUpdate(Nothing, newRow)
                    ' Records the new field as the table's IdentityColumn and redisplays the
                    ' table. DoEvents lets the form handle pending messages before more rows are
                    ' added.
                    CType(lvTable.SelectedItems(0).Tag, DataRow).Item("IdentityColumn") = sQuery
                    SetTableDetails(lvTable.SelectedItems(0).Tag)
                    Application.DoEvents()
                End If
            End If

            ' These seven fields are added without checking for existing ones, so running the
            ' command twice creates duplicate rows.
            newRow = dsTableDataset.Tables("Field").NewRow
            newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
            newRow("Display") = "Link to Circuit Table"
            newRow("Name") = "Circuit_ID"
            newRow("DataType") = "System.Int64"
            HandleFieldUpdate(Nothing, newRow)

            newRow = dsTableDataset.Tables("Field").NewRow
            newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
            newRow("Display") = "Serial Number"
            newRow("Name") = "Serial"
            newRow("DataType") = "System.String"
            HandleFieldUpdate(Nothing, newRow)

            newRow = dsTableDataset.Tables("Field").NewRow
            newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
            newRow("Display") = "Model Number"
            newRow("Name") = "Model"
            newRow("DataType") = "System.String"
            HandleFieldUpdate(Nothing, newRow)

            newRow = dsTableDataset.Tables("Field").NewRow
            newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
            newRow("Display") = "Run Date"
            ' Tables flagged UseUTC store the run date as a DateTimeOffset.
            If bUseUTC Then
                newRow("DataType") = "System.DateTimeOffset"
            Else
                newRow("DataType") = "System.DateTime"
            End If
            newRow("Name") = "RunDate"
            HandleFieldUpdate(Nothing, newRow)

            newRow = dsTableDataset.Tables("Field").NewRow
            newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
            newRow("Display") = "Operator"
            newRow("Name") = "Operator"
            newRow("DataType") = "System.String"
            HandleFieldUpdate(Nothing, newRow)

            newRow = dsTableDataset.Tables("Field").NewRow
            newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
            newRow("Display") = "Station Name"
            newRow("Name") = "StationName"
            newRow("DataType") = "System.String"
            HandleFieldUpdate(Nothing, newRow)

            newRow = dsTableDataset.Tables("Field").NewRow
            newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
            newRow("Display") = "Circuit Number"
            newRow("Name") = "CircuitNumber"
            newRow("DataType") = "System.Int32"
            HandleFieldUpdate(Nothing, newRow)

            txtSerialField.Text = "Serial"
            txtModelField.Text = "Model"
            txtDateField.Text = "RunDate"
        End If
    End Sub
    ''' <summary>
    ''' Adds five fixed recipe-tracking fields, with no check for existing ones. RevDate is always
    ''' DateTime, whatever UseUTC is set to.
    ''' </summary>
    Private Sub mnuGenericRecipeFields_Click(sender As Object, e As EventArgs) Handles mnuGenericRecipeFields.Click
        Dim newRow As DataRow
        newRow = Nothing
        If lvTable.SelectedItems.Count <> 1 Then Return

        newRow = dsTableDataset.Tables("Field").NewRow
        newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
        newRow("Display") = "Model Number"
        newRow("Name") = "ModelNumber"
        newRow("DataType") = "System.String"
        HandleFieldUpdate(Nothing, newRow)

        newRow = dsTableDataset.Tables("Field").NewRow
        newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
        newRow("Display") = "Model Description"
        newRow("Name") = "ModelDesc"
        newRow("DataType") = "System.String"
        HandleFieldUpdate(Nothing, newRow)

        newRow = dsTableDataset.Tables("Field").NewRow
        newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
        newRow("Display") = "Revision Number"
        newRow("Name") = "RevNum"
        newRow("DataType") = "System.Int64"
        HandleFieldUpdate(Nothing, newRow)

        newRow = dsTableDataset.Tables("Field").NewRow
        newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
        newRow("Display") = "Revision Date"
        newRow("Name") = "RevDate"
        newRow("DataType") = "System.DateTime"
        HandleFieldUpdate(Nothing, newRow)

        newRow = dsTableDataset.Tables("Field").NewRow
        newRow("Table_Id") = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Table_Id")
        newRow("Display") = "Revision User"
        newRow("Name") = "RevUser"
        newRow("DataType") = "System.String"
        HandleFieldUpdate(Nothing, newRow)
    End Sub

    Private Sub cmdEditField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditField.Click
        ' The list item's Tag holds the field's DataRow, which is edited in place.
        If lvFields.SelectedItems.Count = 1 Then EditField(lvFields.SelectedItems(0).Tag)
    End Sub
    Private Sub mnuEditField_Click(sender As Object, e As EventArgs) Handles mnuEditField.Click
        If lvFields.SelectedItems.Count = 1 Then EditField(lvFields.SelectedItems(0).Tag)
    End Sub
    Private Sub cmdDeleteField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteField.Click
        DeleteSelectedFields()
    End Sub
    Private Sub mnuMoveToEnvironment_Click(sender As Object, e As EventArgs) Handles mnuMoveToEnvironment.Click
        MoveSelectedFieldsToEnvironment()
    End Sub
    Private Sub mnuDeleteField_Click(sender As Object, e As EventArgs) Handles mnuDeleteField.Click
        ' Reads SelectedItems(0) of lvTable, so a table must be selected, or this line throws
        ' after the deletion. The button version does not record the table.
        DeleteSelectedFields()
        UpdatedTables.Add(lvTable.SelectedItems(0).Text)
    End Sub
    Private Sub DeleteSelectedFields()
        If lvFields.SelectedItems.Count > 0 Then
            ' Goes from the last selected index down, so if DeleteField removes list items during
            ' the loop, the indices not yet visited still point at the same items.
            For nIndex = lvFields.SelectedItems.Count - 1 To 0 Step -1
                Me.DeleteField(lvFields.SelectedItems(nIndex).Tag)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads Environment.xml and Recipe.xml, takes rollback copies, converts each selected field
    ''' into an environment item, and repoints the selected table's recipe fields to it. It then
    ''' deletes the field and finally saves both datasets with their rollback copies.
    ''' </summary>
    Private Sub MoveSelectedFieldsToEnvironment()
        Dim dsEnvironment As New DataSet, dsRollbackEnvironment As DataSet, sXSD As String, dsRecipe As DataSet, dsRollbackRecipe As DataSet
        Dim drNew As DataRow
        sXSD = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" targetNamespace=""http://tempuri.org/DataEngineEnvironment.xsd"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ENVIRONMENT"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""ENVIRONMENTITEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Value"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""DataType"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Location"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMin"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMax"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"
        dsEnvironment.ReadXmlSchema(New StringReader(sXSD))
        dsRecipe = New DataSet
        dsRecipe.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""RECIPES"">    <xs:complexType>      <xs:sequence>        <xs:element name=""RECIPE"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""ShowToUser"" type=""xs:boolean"" />              <xs:element name=""SourceTable"" type=""xs:string"" />              <xs:element name=""KeyComponentMaster"" minOccurs=""0"" type=""xs:string"" />              <xs:element name=""LookupField"" type=""xs:string"" />              <xs:element name=""XAMLFile"" type=""xs:string"" />              <xs:element name=""TriggerField"" type=""xs:string"" />              <xs:element name=""RequiresRevisionLogs"" minOccurs=""0"" type=""xs:boolean"" />              <xs:element name=""RecipeField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Source"" type=""xs:string"" />                    <xs:element name=""Destination"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "            <xs:selector xpath="".//RECIPE"" />" & vbCrLf & "            <xs:field xpath=""Name"" />" & vbCrLf & "            </xs:unique>  </xs:element></xs:schema>"))
        If Not sDataPath.ToUpper.StartsWith("HTTP") Then
            If File.Exists(sDataPath & "Environment.xml") Then
                dsEnvironment.ReadXml(sDataPath & "Environment.xml")
            Else
                ' On a local path with no Environment.xml, the default environment replaces the
                ' dataset built from sXSD and is written out as the new file.
                dsEnvironment = CalveVelItem.GetDefaultEnvironment
                dsEnvironment.WriteXml(sDataPath & "Environment.xml")
            End If
            If File.Exists(sDataPath & "Recipe.xml") Then
                dsRecipe.ReadXml(sDataPath & "Recipe.xml")
            Else
                dsRecipe.WriteXml(sDataPath & "Recipe.xml")
            End If
        Else
            ' Remote files cannot be created here. If either file fails to load, the user is told
            ' to create it first, and nothing is moved.
            Try
                dsEnvironment.ReadXml(sDataPath & "Environment.xml")
            Catch ex As Exception
                MsgBox("Please create environment first.", MsgBoxStyle.Information, "Environment not initialized")
                Exit Sub
            End Try
            Try
                dsRecipe.ReadXml(sDataPath & "Recipe.xml")
            Catch ex As Exception
                MsgBox("Please create Recipes first.", MsgBoxStyle.Information, "Recipes not initialized")
                Exit Sub
            End Try
        End If

        ' The copies are taken after loading and before any change, so SaveEnvironment and
        ' SaveRecipe receive the unchanged state.
        dsRollbackEnvironment = dsEnvironment.Copy
        dsRollbackRecipe = dsRecipe.Copy

        If lvFields.SelectedItems.Count > 0 Then
            For nIndex = lvFields.SelectedItems.Count - 1 To 0 Step -1
                Dim drField As DataRow, sDisplay As String, sValue As String, sName As String, sDataType As String = "", drs() As DataRow
                drField = lvFields.SelectedItems(nIndex).Tag
                sDisplay = drField("Display")
                ' Every moved item starts with the value "1". Types are narrowed: any integer type
                ' becomes Int32, and Single or Double becomes Single, so an Int64 "RevNum" becomes
                ' an Int32 item. A type not listed leaves DataType as "".
                sValue = "1"
                Select Case drField("DataType")
                    Case "System.String"
                        sDataType = "System.String"
                    Case "System.Int16", "System.Int32", "System.Int64"
                        sDataType = "System.Int32"
                    Case "System.Single", "System.Double"
                        sDataType = "System.Single"
                    Case "System.Boolean"
                        sDataType = "System.Boolean"
                    Case "System.DateTime"
                        sDataType = "System.DateTime"
                    Case "System.DateTimeOffset"
                        sDataType = "System.DateTimeOffset"
                End Select
                sName = drField("Name")

                drNew = dsEnvironment.Tables("ENVIRONMENTITEM").NewRow
                drNew("Name") = sName
                drNew("DataType") = sDataType
                drNew("Display") = sDisplay
                drNew("Value") = sValue
                dsEnvironment.Tables("ENVIRONMENTITEM").Rows.Add(drNew)

                drs = dsRecipe.Tables("RECIPE").Select("SourceTable='" & CType(lvTable.SelectedItems(0).Tag, DataRow).Item("Name").ToString & "'")
                For Each row As DataRow In drs
                    Dim drRecipeFields() As DataRow
                    ' In every recipe on the selected table, each recipe field whose Source is
                    ' this field gets the prefix, so "Serial" becomes "ENVIRONMENT::Serial".
                    drRecipeFields = dsRecipe.Tables("RecipeField").Select("RECIPE_Id=" & row("RECIPE_Id") & " AND Source='" & sName & "'")
                    For Each fieldRow As DataRow In drRecipeFields
                        fieldRow("Source") = "ENVIRONMENT::" & sName
                    Next
                Next

                Me.DeleteField(drField)
            Next

            ' The saves run once, after all selected fields are moved. With no field selected,
            ' nothing is saved, although local files may already have been created above.
            SaveEnvironment(dsEnvironment, dsRollbackEnvironment)
            SaveRecipe(dsRecipe, dsRollbackRecipe)
        End If
    End Sub
End Class
