Imports System.IO
Imports Xunit

' The editors are WinForms forms on one display: test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The circuit editor's lower panels, pickers and copies, driven through the example's host on a
''' copy of Data/Circuits; each test checks what Save wrote to Circuit.xml.
''' </summary>
Public Class CircuitEditorTests
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "025c_" & Guid.NewGuid.ToString("N"))
    Private editor As AlveZa.AdministrationCircuit

    Private Function Control(Of T As Windows.Forms.Control)(ByVal f As Form, ByVal sName As String) As T
        Return CType(f.Controls.Find(sName, True)(0), T)
    End Function

    ''' <summary>Opens the editor on a fresh copy of the data and selects the named circuit.</summary>
    Private Sub Open(ByVal sCircuit As String)
        Directory.CreateDirectory(folder)
        For Each f As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Circuits"))
            File.Copy(f, Path.Combine(folder, Path.GetFileName(f)))
        Next
        editor = CType(New AdministrationExample.EditorHost("AdministrationCircuit", folder).Editor, AlveZa.AdministrationCircuit)
        editor.Show()
        Control(Of ListView)(editor, "lvCircuit").Items.Cast(Of ListViewItem).First(Function(li) li.Text = sCircuit).Selected = True
    End Sub

    ''' <summary>Saves, closes, and returns the saved file's rows of the table under the circuit.</summary>
    Private Function SaveAndRead(ByVal sCircuit As String, ByVal sTable As String, ByVal sColumn As String) As String()
        Control(Of Button)(editor, "cmdSave").PerformClick()
        editor.Close()
        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(folder, "Circuit.xml"))
        Directory.Delete(folder, True)
        Dim dr As DataRow = ds.Tables("CIRCUIT").Select("Name='" & sCircuit & "'")(0)
        If sTable = "CIRCUIT" Then Return {dr(sColumn).ToString}
        Return dr.GetChildRows(ds.Tables("CIRCUIT").ChildRelations(sTable)).Select(Function(r) r(sColumn).ToString).ToArray
    End Function

    Private Sub Choose(ByVal sCombo As String, ByVal sDisplay As String)
        Dim cbo As ComboBox = Control(Of ComboBox)(editor, sCombo)
        cbo.SelectedItem = cbo.Items.Cast(Of AlveZa.ObjectComboItem).First(Function(i) i.Display = sDisplay)
    End Sub

    <Fact>
    Public Sub SelectButtonFillsItsBoxFromThePicker()
        Open("Press1")
        Control(Of Button)(editor, "FDWBTN").PerformClick()
        Dim picker As Form = Application.OpenForms.OfType(Of AlveZa.AdministrationUniversalTagPicker).First
        Control(Of TabControl)(picker, "tbMain").SelectedIndex = 7
        Control(Of TextBox)(picker, "TextBox1").Text = "7"
        Control(Of Button)(picker, "Button1").PerformClick()
        Assert.Equal({"LITERAL::7"}, SaveAndRead("Press1", "CIRCUIT", "FinalDataWriteback"))
    End Sub

    <Fact>
    Public Sub OutputMappingIsDeletedAndAdded()
        Open("Press1")
        Control(Of ListView)(editor, "lvOutput").Items(0).Selected = True
        Control(Of ListView)(editor, "lvOutput").ContextMenuStrip.Items("mnuDeleteMapping").PerformClick()
        Choose("cboOutputMappings", "Leaks")
        Control(Of Button)(editor, "cmdAddMapping").PerformClick()
        Assert.Equal({"Leaks"}, SaveAndRead("Press1", "CIRCUIT_OUTPUTMAPPING", "Name"))
    End Sub

    <Fact>
    Public Sub PrintLinkIsAddedAndDeleted()
        Open("Press2")
        Choose("cboPrintLinks", "PartLabel")
        Control(Of Button)(editor, "cmdAddPrintLink").PerformClick()
        Assert.Equal("PartLabel", Control(Of ListView)(editor, "lvPrintLink").Items(0).Text)
        Control(Of ListView)(editor, "lvPrintLink").Items(0).Selected = True
        Control(Of Button)(editor, "cmdDeletePrintLink").PerformClick()
        Choose("cboPrintLinks", "PartLabel")
        Control(Of Button)(editor, "cmdAddPrintLink").PerformClick()
        Assert.Equal({"PartLabel"}, SaveAndRead("Press2", "CIRCUIT_PRINTLINK", "name"))
    End Sub

    <Fact>
    Public Sub FileTemplateIsAdded()
        Open("Press2")
        Choose("cboFileTemplates", "Unit Report")
        Control(Of Button)(editor, "cmdAddTemplate").PerformClick()
        Assert.Equal({"Unit Report"}, SaveAndRead("Press2", "CIRCUIT_FILETEMPLATE", "name"))
    End Sub

    ''' <summary>
    ''' Add Many on Press2, renamed Mixer and given a print link, makes Mixer1 (the source) and
    ''' Mixer2 with the print link, without new mappings or recipes (the dialog is answered from a
    ''' timer while it is shown), and the folder's Circuit.xml has both at once; Copy on Press1
    ''' makes Press1_Copy with Press1's output mapping.
    ''' </summary>
    <Fact>
    Public Sub AddManyAndCopyMakeNewCircuits()
        Open("Press2")
        Control(Of TextBox)(editor, "txtName").Text = "Mixer"
        Choose("cboPrintLinks", "PartLabel")
        Control(Of Button)(editor, "cmdAddPrintLink").PerformClick()
        Dim answer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler answer.Tick, Sub()
                                    Dim dlg As Form = Application.OpenForms.OfType(Of AlveZa.MultiCircuitCreator).FirstOrDefault
                                    If dlg Is Nothing Then Exit Sub
                                    answer.Stop()
                                    Control(Of NumericUpDown)(dlg, "AmountBox").Value = 1
                                    Control(Of CheckBox)(dlg, "OutChx").Checked = False
                                    Control(Of CheckBox)(dlg, "RecChx").Checked = False
                                    Control(Of Button)(dlg, "Button1").PerformClick()
                                End Sub
        answer.Start()
        Control(Of Button)(editor, "Button1").PerformClick()
        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(folder, "Circuit.xml"))
        Dim mixer2 As DataRow = ds.Tables("CIRCUIT").Select("Name='Mixer2'").Single
        Assert.Equal({"Mixer1", "Mixer2"}, ds.Tables("CIRCUIT").Select("Name LIKE 'Mixer*'").Select(Function(r) r("Name").ToString))
        Assert.Equal("PartLabel", mixer2.GetChildRows(ds.Tables("CIRCUIT").ChildRelations("CIRCUIT_PRINTLINK")).Single()("name"))

        Dim lv As ListView = Control(Of ListView)(editor, "lvCircuit")
        lv.SelectedItems.Clear()
        lv.Items.Cast(Of ListViewItem).First(Function(li) li.Text = "Press1").Selected = True
        lv.ContextMenuStrip.Items("mnuCopyCircuit").PerformClick()
        Assert.Equal({"Results"}, SaveAndRead("Press1_Copy", "CIRCUIT_OUTPUTMAPPING", "Name"))
    End Sub

    ''' <summary>
    ''' On the engine's URL (the stand-in serving a copy of Data/Circuits, which has no modbus.xml
    ''' or Recipe.xml) the editor offers the print links and file templates it reads there.
    ''' </summary>
    <Fact>
    Public Sub OnTheEngineUrlPrintLinksAndTemplatesAreOffered()
        Directory.CreateDirectory(folder)
        For Each f As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Circuits"))
            File.Copy(f, Path.Combine(folder, Path.GetFileName(f)))
        Next
        Dim port As Integer = New EngineStandIn.Engine(folder).Listen(0)
        editor = CType(New AdministrationExample.EditorHost("AdministrationCircuit", $"http://127.0.0.1:{port}/%%SPECIAL::CONFIGURATIONDATAPATH%%").Editor, AlveZa.AdministrationCircuit)
        editor.Show()
        Control(Of ListView)(editor, "lvCircuit").Items(1).Selected = True
        Choose("cboPrintLinks", "PartLabel")
        Choose("cboFileTemplates", "Unit Report")
        editor.Dispose()
        Directory.Delete(folder, True)
    End Sub
End Class
