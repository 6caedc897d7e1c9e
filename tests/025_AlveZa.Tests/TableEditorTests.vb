Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The table designer opened by the example's host on a copy of the example's Table.xml (one XML
''' table, Models, with fields Model_ID, Model and FillVolume).
''' </summary>
Public Class TableEditorTests
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "025t_" & Guid.NewGuid.ToString("N"))
    Private editor As AlveZa.AdministrationTable

    Private Sub OpenEditor()
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config", "Table.xml"), Path.Combine(folder, "Table.xml"))
        editor = CType(New AdministrationExample.EditorHost("AdministrationTable", folder).Editor, AlveZa.AdministrationTable)
        editor.Show()
    End Sub

    ''' <summary>
    ''' A control or menu item of the form (they are Friend).
    ''' </summary>
    Private Function Part(Of T)(sName As String) As T
        Return CType(GetType(AlveZa.AdministrationTable).GetProperty(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(editor), T)
    End Function

    Private Sub Click(sName As String)
        Part(Of ToolStripMenuItem)(sName).PerformClick()
    End Sub

    Private Function SaveAndRead() As DataSet
        Dim accepted As Integer = 0
        AddHandler editor.Table_Dataset_Accepted, Sub(s, ds, p) accepted += 1
        Part(Of Button)("cmdSave").PerformClick()
        editor.Close()
        Assert.Equal(1, accepted)
        Dim saved As New DataSet
        saved.ReadXml(Path.Combine(folder, "Table.xml"))
        Directory.Delete(folder, True)
        Return saved
    End Function

    ''' <summary>
    ''' Load lists the tables; the "Add Table" menu adds one, which Save writes.
    ''' </summary>
    <Fact>
    Public Sub AddTableFromTheMenuIsListedAndSaved()
        OpenEditor()
        Assert.Equal(1, Part(Of ListView)("lvTable").Items.Count)
        Click("AddToolStripMenuItem")
        Assert.Equal(2, Part(Of ListView)("lvTable").Items.Count)
        Dim saved = SaveAndRead()
        Assert.Equal(2, saved.Tables("Table").Rows.Count)
        Assert.StartsWith("NewTable_", saved.Tables("Table").Rows(1)("Name").ToString)
    End Sub

    ''' <summary>
    ''' Edits of the detail boxes reach the selected table row (SetDirty through SetTableRow).
    ''' </summary>
    <Fact>
    Public Sub DetailEditsAreWrittenBackToTheTable()
        OpenEditor()
        Part(Of ListView)("lvTable").Items(0).Selected = True
        Part(Of CheckBox)("chkShowInOutput").Checked = True
        Part(Of TextBox)("txtTemplateFile").Text = "Models.xlsx"
        Dim row As DataRow = SaveAndRead().Tables("Table").Rows(0)
        Assert.Equal("true", row("ShownInOutputView").ToString.ToLower)
        Assert.Equal("Models.xlsx", row("TemplateFile"))
        Assert.Equal("Model", row("ModelField"))
    End Sub

    ''' <summary>
    ''' "Toggle Primary Key" adds the selected field to the key, and "Set as Serial Field" puts its
    ''' name into the serial field of the table.
    ''' </summary>
    <Fact>
    Public Sub FieldMenuSetsKeyAndSerialField()
        OpenEditor()
        Part(Of ListView)("lvTable").Items(0).Selected = True
        Dim lvi As ListViewItem = Part(Of ListView)("lvFields").Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(2).Text = "FillVolume")
        lvi.Selected = True
        Click("mnuAddToKey")
        Assert.Equal("Yes", lvi.SubItems(3).Text)
        Click("mnuSetSerialField")
        Assert.Equal("FillVolume", Part(Of TextBox)("txtSerialField").Text)
        Dim saved = SaveAndRead()
        Assert.Equal("FillVolume", saved.Tables("Table").Rows(0)("SerialField"))
        Assert.Contains("FillVolume", saved.Tables("KeyField").Rows.Cast(Of DataRow).Select(Function(r) r("Name").ToString))
    End Sub
End Class
