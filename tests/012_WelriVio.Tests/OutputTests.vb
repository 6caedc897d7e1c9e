Imports Xunit

''' <summary>The output browser's table read (/GetData), as modWPFGlobals gives it to the controls.</summary>
Public Class OutputTests
    Implements IClassFixture(Of EngineFixture)

    Private ReadOnly engine As EngineFixture

    Public Sub New(fixture As EngineFixture)
        engine = fixture
    End Sub

    <Fact>
    Public Sub GetData_GivesTheTableRows()
        Dim ds As DataSet = WelriVio.modWPFGlobals.GetTableDataFromDataservEngine(engine.Url & "GetData?Table=Models&SortField=Model&SortDirection=DESC")
        Assert.Equal({"B100", "A200", "A100"}, ds.Tables(0).AsEnumerable().Select(Function(r) CStr(r("Model"))).ToArray())
    End Sub

End Class
