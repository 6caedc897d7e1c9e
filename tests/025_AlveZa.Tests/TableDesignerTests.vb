Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The table designer on a copy of the example's Config folder (table Models, an XML store with
''' fields Model_ID (identity and key), Model and FillVolume; recipe Demo takes FillVolume).
''' Dialogs the menus put up are answered from a timer while they are shown.
''' </summary>
Public Class TableDesignerTests
    Implements IDisposable
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "025d_" & Guid.NewGuid.ToString("N"))
    Private editor As AlveZa.AdministrationTable
    Private ReadOnly messages As New List(Of String)

    Private Sub OpenEditor()
        Directory.CreateDirectory(folder)
        For Each sFile As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config"))
            File.Copy(sFile, Path.Combine(folder, Path.GetFileName(sFile)))
        Next
        editor = CType(New AdministrationExample.EditorHost("AdministrationTable", folder).Editor, AlveZa.AdministrationTable)
        editor.Show()
        Part(Of ListView)("lvTable").Items(0).Selected = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        editor?.Dispose()
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
    End Sub

    Private Function Part(Of T)(sName As String) As T
        Return CType(GetType(AlveZa.AdministrationTable).GetProperty(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(editor), T)
    End Function

    Private Sub SelectField(sName As String)
        Part(Of ListView)("lvFields").Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(2).Text = sName).Selected = True
    End Sub

    ''' <summary>
    ''' Clicks the menu item; each input box it shows gets the next answer, each message is noted
    ''' and closed with OK/Yes/Okay.
    ''' </summary>
    Private Sub Click(sItem As String, ParamArray answers As String())
        Dim pending As New Queue(Of String)(answers)
        Dim answer As New Timer With {.Interval = 50}
        AddHandler answer.Tick, Sub()
                                    For Each dlg As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot editor AndAlso f.Modal).ToList
                                        Dim all As New List(Of Control)
                                        Dim look As Action(Of Control) = Sub(c)
                                                                             all.Add(c)
                                                                             For Each child As Control In c.Controls : look(child) : Next
                                                                         End Sub
                                        look(dlg)
                                        Dim box As TextBox = all.OfType(Of TextBox).FirstOrDefault
                                        If box IsNot Nothing Then box.Text = pending.Dequeue
                                        ' Message text is a label, or a field of the message form.
                                        messages.Add(String.Join(" ", all.OfType(Of Label).Select(Function(l) l.Text).Concat(
                                            dlg.GetType.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(dlg))))))
                                        all.OfType(Of Button).First(Function(b) {"OK", "Yes", "Okay"}.Contains(b.Text)).PerformClick()
                                    Next
                                End Sub
        answer.Start()
        Dim item As ToolStripItem = Part(Of ToolStripItem)(sItem)
        If item.Available Then item.PerformClick() Else GetType(ToolStripItem).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, {EventArgs.Empty})
        answer.Stop()
    End Sub

    Private Function SaveAndRead(Optional sFile As String = "Table.xml") As DataSet
        Part(Of Button)("cmdSave").PerformClick()
        editor.Close()
        Dim saved As New DataSet
        saved.ReadXml(Path.Combine(folder, sFile))
        Return saved
    End Function

    Private Function Names(ds As DataSet, sTable As String, Optional sColumn As String = "Name") As String()
        Return ds.Tables(sTable).Rows.Cast(Of DataRow).Select(Function(r) r(sColumn).ToString).ToArray
    End Function

    ''' <summary>
    ''' Validate (Or Create) makes the table's XML store; Check Exists then finds it; Truncate Rows
    ''' removes every row written to it since.
    ''' </summary>
    <Fact>
    Public Sub ValidateCreatesTheStoreAndTruncateEmptiesIt()
        OpenEditor()
        Click("mnuCreateTable")
        Dim sStore As String = Path.Combine(folder, "Models.xml")
        Dim ds As New DataSet
        ds.ReadXml(sStore, XmlReadMode.ReadSchema)
        Assert.Equal({"Model_ID", "Model", "FillVolume"}, ds.Tables("Models").Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        ds.Tables("Models").Rows.Add(1, "A", 10)
        ds.Tables("Models").Rows.Add(2, "B", 20)
        ds.WriteXml(sStore, XmlWriteMode.WriteSchema)

        Click("mnuCheckExists")
        Click("TruncateRowsToolStripMenuItem")
        Assert.Contains(messages, Function(m) m.Contains("'Models' exists"))
        Assert.Contains(messages, Function(m) m.Contains("Rows left in `Models`: 0"))
        ds = New DataSet
        ds.ReadXml(sStore, XmlReadMode.ReadSchema)
        Assert.Equal(0, ds.Tables("Models").Rows.Count)
    End Sub

    ''' <summary>
    ''' Rename Table and the connection strings' Replace All take their texts from input boxes.
    ''' </summary>
    <Fact>
    Public Sub RenameAndReplaceAllAreSaved()
        OpenEditor()
        Click("RenameTableToolStripMenuItem", "Products")
        Assert.Equal("Products", Part(Of TextBox)("txtName").Text)
        Click("ReplaceAllToolStripMenuItem", "Models.xml", "Products.xml")
        Dim row As DataRow = SaveAndRead().Tables("Table").Rows(0)
        Assert.Equal("Products", row("Name"))
        Assert.Equal("%%SPECIAL::CONFIGURATIONDATAPATH%%Products.xml", row("ConnectionString"))
    End Sub

    ''' <summary>
    ''' Copy makes a field with a text of its name replaced; Multi-Replace on names edits every
    ''' field.
    ''' </summary>
    <Fact>
    Public Sub FieldCopyAndNameReplaceAreSaved()
        OpenEditor()
        SelectField("FillVolume")
        Click("CopyToolStripMenuItem", "Fill", "Drain")
        Click("NameToolStripMenuItem", "Volume", "Vol")
        Dim saved = SaveAndRead()
        Assert.Equal({"Model_ID", "Model", "FillVol", "DrainVol"}, Names(saved, "Field"))
        Assert.Contains("Drain Volume", Names(saved, "Field", "Display"))
    End Sub

    ''' <summary>
    ''' The other detail boxes write back too; a name another table has turns the name box red and
    ''' the save writes nothing.
    ''' </summary>
    <Fact>
    Public Sub DuplicateNameIsRedAndNotSaved()
        OpenEditor()
        Part(Of TextBox)("txtDisplay").Text = "Model List"
        Assert.Equal("Model List", Part(Of ListView)("lvTable").Items(0).Text)
        Click("AddToolStripMenuItem")
        Dim lv As ListView = Part(Of ListView)("lvTable")
        lv.Items(0).Selected = False
        lv.Items(1).Selected = True
        Part(Of TextBox)("txtName").Text = "Models"
        Assert.Equal(Color.IndianRed.ToArgb, Part(Of TextBox)("txtName").BackColor.ToArgb)
        Dim before As String = File.ReadAllText(Path.Combine(folder, "Table.xml"))
        Part(Of Button)("cmdSave").PerformClick()
        Assert.Equal(before, File.ReadAllText(Path.Combine(folder, "Table.xml")))
    End Sub

    ''' <summary>
    ''' Move Up swaps the field with the one above; the key stays with Model_ID.
    ''' </summary>
    <Fact>
    Public Sub MoveUpKeepsTheKeyWithItsField()
        OpenEditor()
        SelectField("Model")
        Click("mnuFieldUp")
        Dim items = Part(Of ListView)("lvFields").Items
        Assert.Equal({"Model", ""}, {items(0).SubItems(2).Text, items(0).SubItems(3).Text})
        Assert.Equal({"Model_ID", "Yes"}, {items(1).SubItems(2).Text, items(1).SubItems(3).Text})
        Dim saved = SaveAndRead()
        Assert.Equal({"Model", "Model_ID", "FillVolume"}, Names(saved, "Field"))
        Assert.Equal({"Model_ID"}, Names(saved, "KeyField"))
    End Sub

    ''' <summary>
    ''' Generic output fields add the run fields and point the serial, model and date boxes at them.
    ''' </summary>
    <Fact>
    Public Sub GenericOutputFieldsAreAdded()
        OpenEditor()
        Click("mnuGenericOutputFields")
        Dim saved = SaveAndRead()
        Assert.Subset(New HashSet(Of String)(Names(saved, "Field")), New HashSet(Of String)({"Circuit_ID", "Serial", "RunDate", "Operator", "StationName", "CircuitNumber"}))
        Dim row As DataRow = saved.Tables("Table").Rows(0)
        Assert.Equal({"Serial", "Model", "RunDate"}, {row("SerialField"), row("ModelField"), row("DateField")})
    End Sub

    ''' <summary>
    ''' Generic recipe fields add ModelNumber; Yes to updating the recipe's caption for it ("Model
    ''' No.") also sets the caption of its label in the recipe's layout, a XAML file that starts
    ''' with an XML declaration.
    ''' </summary>
    <Fact>
    Public Sub RecipeCaptionUpdateReachesTheLayoutLabel()
        OpenEditor()
        Dim sRecipe As String = Path.Combine(folder, "Recipe.xml")
        File.WriteAllText(sRecipe, File.ReadAllText(sRecipe).Replace("<XAMLFile>", "<XAMLFile>%%SPECIAL::CONFIGURATIONDATAPATH%%").Replace("</RECIPE>",
            "<RecipeField><Source>ModelNumber</Source><Destination>TAGGROUP::Demo::TAG::Counter</Destination><Display>Model No.</Display></RecipeField></RECIPE>"))
        Dim sLayout As String = Path.Combine(folder, "MODELSLAYOUT.XAML")
        File.WriteAllText(sLayout, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<Grid xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/presentation"" " &
            "xmlns:x=""http://schemas.microsoft.com/winfx/2006/xaml""><Label x:Name=""lblModelNumber"" Content=""Model No."" /></Grid>")
        Click("mnuGenericRecipeFields")

        Assert.Contains("Content=""Model Number""", File.ReadAllText(sLayout))
    End Sub

    ''' <summary>
    ''' Move to Environment makes FillVolume an environment item and points the recipe at it.
    ''' </summary>
    <Fact>
    Public Sub MoveToEnvironmentRedirectsTheRecipe()
        OpenEditor()
        SelectField("FillVolume")
        Click("mnuMoveToEnvironment")
        Assert.Contains("FillVolume", Names(SaveAndRead("Environment.xml"), "ENVIRONMENTITEM"))
        Dim recipe As New DataSet
        recipe.ReadXml(Path.Combine(folder, "Recipe.xml"))
        Assert.Contains("ENVIRONMENT::FillVolume", Names(recipe, "RecipeField", "Source"))
        Dim table As New DataSet
        table.ReadXml(Path.Combine(folder, "Table.xml"))
        Assert.DoesNotContain("FillVolume", Names(table, "Field"))
    End Sub

    ''' <summary>
    ''' Import From Taglist lists the tag groups; a group adds its tags as fields of their types.
    ''' </summary>
    <Fact>
    Public Sub TagGroupImportAddsTypedFields()
        OpenEditor()
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Part(Of Label)("lblImport"), {New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)})
        Part(Of ToolStripMenuItem)("mnuTagGroups").DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Demo").PerformClick()
        Dim saved = SaveAndRead()
        Dim types = saved.Tables("Field").Rows.Cast(Of DataRow).ToDictionary(Function(r) r("Name").ToString, Function(r) r("DataType").ToString)
        Assert.Equal({"System.Int32", "System.Boolean", "System.String"}, {types("Counter"), types("InServiceMode"), types("Message")})
    End Sub

    ''' <summary>
    ''' On an SQLite store the field checked as identity is saved as IdentityColumn by its name,
    ''' also when the table is edited after.
    ''' </summary>
    <Fact>
    Public Sub CheckedIdentityIsSavedByTheFieldsName()
        OpenEditor()
        Dim cbo As ComboBox = Part(Of ComboBox)("cboStorageType")
        cbo.SelectedIndex = cbo.FindStringExact("SQLite")
        Part(Of ListView)("lvFields").Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(2).Text = "FillVolume").Checked = True
        Part(Of TextBox)("txtDisplay").Text = "Model List"
        Assert.Equal("FillVolume", SaveAndRead().Tables("Table").Rows(0)("IdentityColumn"))
    End Sub
End Class
