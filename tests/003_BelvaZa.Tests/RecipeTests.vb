' Opens two recipe windows. The revision viewer is pointed at the in-process engine's
' configuration path, and its grid is read straight after Show. The recipe selector is shown
' modally through WhileShown, and the test records the name its Recipe_Selected event reports.
Imports BelvaZa
Imports Xunit

''' <summary>The recipe windows 022 opens that are WinForms: the revision list and the recipe selector.</summary>
Public Class RecipeTests
    Implements IClassFixture(Of EngineFixture)

    Private ReadOnly engine As EngineFixture

    Public Sub New(fixture As EngineFixture)
        engine = fixture
    End Sub

    <Fact>
    Public Sub RevisionViewer_ListsTheEnginesRecipeRevisions_NewestFirst()
        ' The %%SPECIAL::CONFIGURATIONDATAPATH%% placeholder is passed inside the URL as it
        ' stands.
        Using frm As New RecipeRevisionViewer("HTTP://127.0.0.1:" & engine.Port & "/%%SPECIAL::CONFIGURATIONDATAPATH%%")
            frm.Show()
            Dim dg As DataGridView = Find(Of DataGridView)(frm, "dgRevisions")
            Assert.Equal({"B100", "A100"}, dg.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("RevModel").Value)).ToArray())
            Assert.Equal("New model", dg.Rows(0).Cells("Comment").Value)
        End Using
    End Sub

    <Fact>
    Public Sub RecipeSelector_GivesTheChosenRecipe()
        Dim chosen As New List(Of String)
        Dim sel As New frmRecipeSelector(New List(Of String) From {"Models", "Cartons"})
        ' Collects every name the selector raises, so the test can check that exactly one was
        ' given.
        AddHandler sel.Recipe_Selected, Sub(name) chosen.Add(name)
        WhileShown(Of frmRecipeSelector)(
            Sub() sel.ShowDialog(),
            Sub(frm)
                ' Index 1 of the list is Cartons, the second recipe passed in.
                Find(Of ListBox)(frm, "lstRecipes").SelectedIndex = 1
                Find(Of Button)(frm, "cmdOK").PerformClick()
            End Sub)
        Assert.Equal({"Cartons"}, chosen)
    End Sub
End Class
