Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The label designer, opened through the example's host on a copy of Data/PrintLayout.xml
''' (layout PartLabel: a text, a barcode, a shape and the variables Serial and Model).
''' </summary>
Public Class PrintLayoutEditorTests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "025pl_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly editor As AlveZa.AdministrationPrintLayout

    Public Sub New()
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "PrintLayout.xml"), Path.Combine(folder, "PrintLayout.xml"))
        editor = CType(New AdministrationExample.EditorHost("AdministrationPrintLayout", folder).Editor, AlveZa.AdministrationPrintLayout)
        editor.Show()
        Item(Of ListView)("lvLayouts").Items(0).Selected = True
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        editor.Close()
        Directory.Delete(folder, True)
    End Sub

    Private Function Item(Of T)(ByVal sName As String) As T
        Return CType(GetType(AlveZa.AdministrationPrintLayout).GetProperty(sName, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(editor), T)
    End Function

    Private Sub ShowTab(ByVal sName As String)
        Dim tp As TabPage = Item(Of TabPage)(sName)
        CType(tp.Parent, TabControl).SelectedTab = tp
    End Sub

    Private Function Saved() As DataSet
        Item(Of Button)("cmdSave").PerformClick()
        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(folder, "PrintLayout.xml"))
        Return ds
    End Function

    ''' <summary>
    ''' Menu items and buttons joined to their methods: the Model type item, Text Down and
    ''' Copy Layout change the layout, and the save holds all three.
    ''' </summary>
    <Fact>
    Public Sub TypeMenuTextDownAndCopyLayoutReachTheSavedFile()
        Item(Of ListView)("lvVariables").Items(0).Selected = True
        Item(Of ToolStripMenuItem)("ModelToolStripMenuItem").PerformClick()
        Item(Of Button)("cmdTextDown").PerformClick()
        Item(Of ToolStripMenuItem)("mnuCopyLayout").PerformClick()

        Dim ds As DataSet = Saved()
        Assert.Equal("Model", ds.Tables("VARIABLE").Rows(0)("type"))
        Assert.Equal("60", ds.Tables("TEXT").Rows(0)("y"))
        Assert.Equal("PartLabel_copy", ds.Tables("LAYOUT").Rows(1)("name"))
    End Sub

    ''' <summary>
    ''' Editors joined to a shared method: border weight and inside colour to UpdateShape, DPI and
    ''' revision to udWidth_ValueChanged, forced height to UpdateLabel.
    ''' </summary>
    <Fact>
    Public Sub SharedUpdatersWriteShapeLayoutAndLabelFields()
        ShowTab("TabPage4")
        Item(Of ListView)("lvShapes").Items(0).Selected = True
        Item(Of NumericUpDown)("udBorderWeight").Value = 7
        Item(Of Panel)("pnlShapeInsideColor").BackColor = Color.Blue
        Item(Of NumericUpDown)("udDPI").Value = 200
        Item(Of TextBox)("txtRevision").Text = "B"
        ShowTab("TabPage2")
        Item(Of ListView)("lvLabels").Items(0).Selected = True
        Item(Of NumericUpDown)("udForcedHeight").Value = 25

        Dim ds As DataSet = Saved()
        Assert.Equal("7", ds.Tables("SHAPE").Rows(0)("lineweight"))
        Assert.Equal(Color.Blue.ToArgb.ToString, ds.Tables("SHAPE").Rows(0)("color"))
        Assert.Equal("200", ds.Tables("LAYOUT").Rows(0)("dpi"))
        Assert.Equal("B", ds.Tables("LAYOUT").Rows(0)("revision"))
        Assert.Equal("25", ds.Tables("TEXT").Rows(0)("forcedheight"))
    End Sub

    ''' <summary>
    ''' Load From Print Mapping opens the mapping editor on the same folder.
    ''' </summary>
    <Fact>
    Public Sub PrintMappingItemOpensTheMappingEditor()
        Item(Of ToolStripMenuItem)("mnuPrintMapping").PerformClick()

        Dim frm As AlveZa.AdministrationPrintMapping = Application.OpenForms.OfType(Of AlveZa.AdministrationPrintMapping).Single
        Assert.Equal(editor.DataPath, frm.DataPath)
        frm.Close()
    End Sub

    ''' <summary>
    ''' After a Save of a change the layout stays selected: the next revision typed is saved too,
    ''' and the canvas holds each item once.
    ''' </summary>
    <Fact>
    Public Sub EditAfterSaveIsSavedAndItemsAreDrawnOnce()
        Dim canvas As Control.ControlCollection = Item(Of SeldaVex.DisplayObject)("doLayout").GetDisplayPanel.Controls
        Application.DoEvents()
        Dim iItems As Integer = canvas.Count
        Item(Of TextBox)("txtRevision").Text = "C2"
        Saved()
        Item(Of TextBox)("txtRevision").Text = "C3"
        Application.DoEvents()

        Assert.Equal("C3", Saved().Tables("LAYOUT").Rows(0)("revision"))
        Application.DoEvents()
        Assert.Equal(iItems, canvas.Count)
    End Sub

    ''' <summary>
    ''' Cancel on the source type prompt puts the type back without asking again; the image keeps
    ''' its source.
    ''' </summary>
    <Fact>
    Public Sub CancelledSourceTypeChangeAsksOnceAndKeepsTheSource()
        ShowTab("TabPage4")
        GetType(AlveZa.AdministrationPrintLayout).GetField("lvEditing", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(editor, Item(Of ListView)("lvImages"))
        Item(Of ToolStripMenuItem)("mnuAddItem").PerformClick()
        Item(Of ListView)("lvImages").Items(0).Selected = True
        Dim nPrompts As Integer = 0
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType.Name = "MessageBoxForm")
                                 If frm Is Nothing Then Return
                                 nPrompts += 1
                                 frm.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Cancel").PerformClick()
                             End Sub
        tmr.Start()
        Item(Of ComboBox)("cboSourceType").SelectedIndex = 1
        tmr.Dispose()

        Assert.Equal("[default]", Saved().Tables("IMAGE").Rows(0)("source"))
        Assert.Equal(1, nPrompts)
    End Sub
End Class
