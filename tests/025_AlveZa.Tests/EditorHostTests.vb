Imports System.IO
Imports Xunit

Public Class EditorHostTests
    ''' <summary>
    ''' The example's host opens the circuit editor on a copy of Data; a renamed circuit saved in
    ''' the editor reaches Circuit.xml of that folder.
    ''' </summary>
    <Fact>
    Public Sub CircuitRenameSavedInTheEditorIsWrittenBackToTheFolder()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "025_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Circuit.xml"), Path.Combine(folder, "Circuit.xml"))

        Dim host As New AdministrationExample.EditorHost("AdministrationCircuit", folder)
        Dim editor As AlveZa.AdministrationCircuit = CType(host.Editor, AlveZa.AdministrationCircuit)
        editor.Show()
        editor.CircuitDataset.Tables("CIRCUIT").Rows(0)("Name") = "Press9"
        CType(editor.Controls.Find("cmdSave", True)(0), Button).PerformClick()
        editor.Close()

        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(folder, "Circuit.xml"))
        Assert.Equal("Press9", ds.Tables("CIRCUIT").Rows(0)("Name"))
        Directory.Delete(folder, True)
    End Sub
End Class
