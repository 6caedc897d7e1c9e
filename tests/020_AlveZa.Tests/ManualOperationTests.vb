' Reads the test ManualOperation.xml through its schema into a DataSet and builds a
' SequenceCollection from its SEQUENCE rows, which is what Sequences does for each test. The tests
' then check what Sequence, Operation, Prompt and OperationField take from the file. They also
' check what the Operation constructor gives when built in code, and how RequiredFieldsSatisfied
' reports missing input through its event.
Imports System.IO
Imports Xunit

Public Class ManualOperationTests
    Private Shared ReadOnly DataFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data") & Path.DirectorySeparatorChar

    ''' <summary>The sequences of the test ManualOperation.xml, read as the manual-operation handler reads them.</summary>
    Private Shared Function Sequences() As SequenceCollection
        Dim ds As New DataSet
        ' Reading the schema first means the data fills the schema's tables and column types
        ' instead of inferred ones.
        ds.ReadXmlSchema(DataFolder & "ManualOperation.xsd")
        ds.ReadXml(DataFolder & "ManualOperation.xml")
        Dim col As New SequenceCollection()
        For Each dr As DataRow In ds.Tables("SEQUENCE").Rows
            col.Add(New Sequence(dr))
        Next
        Return col
    End Function

    <Fact>
    Public Sub Sequence_FromTheManualOperationFile_HoldsItsOperationsFieldsAndPrompts()
        ' The lookups use CALIBRATE and start while other lines use Calibrate, Start and
        ' ReadPressure, so keys are expected to match regardless of case.
        Dim seq As Sequence = Sequences()("CALIBRATE")
        Assert.Equal("Start", seq.EntryPoint)
        Dim start As Operation = seq.Operations("start")
        Assert.Equal({"Calibrate", "Calibrate"}, seq.Operations.Cast(Of Operation).Select(Function(o) o.Sequence))
        Assert.Equal((Operation.OperationType.Prompt_OK, Operation.TriggerTypes.UserInitiated, "Main"), (start.Type, start.TriggerType, start.SpecificScreen))
        Assert.Equal(("Ready to calibrate?", Prompt.PromptTypes.YesNo), (start.Prompt.Display, start.Prompt.PromptType))
        Assert.Equal({"Reset"}, start.WriteTagGroups)
        ' An operation without read tags gives Nothing, not an empty array.
        Assert.Null(start.ReadTags)
        Assert.Equal(("ParentOperation", "OK"), (start.SpawnOperations("ReadPressure").TriggerType, start.SpawnOperations("ReadPressure").TriggerValue))
        Dim field As OperationField = start.OperationFields("Operator")
        Assert.Equal((GetType(String), True, OperationField.OperationFieldDirection.Input, "TAG:Operator", "Users"),
                     (CType(field.DataType, Type), field.Required, field.Direction, field.Destination, field.LookupList))
        Dim read As Operation = seq.Operations("ReadPressure")
        Assert.Equal((Operation.OperationType.PLCRead, Operation.TriggerTypes.ParentOperation), (read.Type, read.TriggerType))
        Assert.Equal({"TAG:Pressure"}, read.ReadTags)
        Assert.Equal({"Part"}, read.Tables)
    End Sub

    <Fact>
    Public Sub Operation_BuiltInCode_GetsAGuidAndAPromptOnlyWhereOneIsShown()
        ' Both are built in code: the Prompt_OK with Information, and the PLCWrite with Critical,
        ' no prompt text and the screen Main.
        Dim ok As New Operation("Hello", Operation.OperationType.Prompt_OK, "Hello", Operation.TriggerTypes.UserInitiated, "", Nothing, "", Prompt.PromptTypes.Information)
        Dim write As New Operation("Write", Operation.OperationType.PLCWrite, "Write", Operation.TriggerTypes.PLCValue, "TAG:Go", 1, "", Prompt.PromptTypes.Critical, "Main")
        ' Each operation gets its own GUID string, which must parse as a Guid.
        Assert.True(Guid.TryParse(ok.CommandGUID, Nothing))
        Assert.NotEqual(ok.CommandGUID, write.CommandGUID)
        Assert.Equal(Prompt.PromptTypes.Information, ok.Prompt.PromptType)
        ' With no prompt text, a write gets the empty Information prompt the getter supplies.
        Assert.Equal(("", Prompt.PromptTypes.Information, "Main"), (write.Prompt.Display, write.Prompt.PromptType, write.SpecificScreen))
    End Sub

    <Fact>
    Public Sub RequiredFieldsSatisfied_ReportsTheFirstMissingRequiredInput()
        Dim op As Operation = Sequences()("Calibrate").Operations("Start")
        ' A required Output field is added here, and it must not be reported, since only the
        ' Operator input is missing.
        op.OperationFields.Add(New OperationField("", "TAG:Shown", OperationField.OperationFieldDirection.Output, "", "Shown", True, "Shown", GetType(String)))
        Dim missing As New List(Of String)
        AddHandler op.RequiredFieldNotSupplied, Sub(sender, f) missing.Add(f.Name)
        Assert.False(op.RequiredFieldsSatisfied)
        op.OperationFields("Operator").Value = "Ann"
        Assert.True(op.RequiredFieldsSatisfied)
        ' The event fired only on the failing call, and only once, for Operator.
        Assert.Equal({"Operator"}, missing)
    End Sub
End Class
