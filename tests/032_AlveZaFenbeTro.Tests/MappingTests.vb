' Checks how mapping rows become field mappings on a table, and how a cross reference renames
' columns from another source to the standard names. OutputMapping takes DataRows with Source and
' Destination columns and resolves each Destination against the table's Fields.
' TableCrossReference.Normalize matches its mapped names without regard to case and returns a
' renamed copy. GetNormalizedDataTable turns a raw table into one named after the table with a
' _Normalized suffix.
Imports AlveZa.FenbeTro.BeltadorSPC
Imports Xunit

Public Class MappingTests
    <Fact>
    Public Sub OutputMapping_MapsEngineFieldsToTheTableFields()
        Dim t As Table = PartTable(Table.DataStoreType.XML, "")
        Dim rows As New DataTable
        rows.Columns.Add("Source")
        rows.Columns.Add("Destination")
        rows.Rows.Add("TAG::SerialTag", "Serial")
        rows.Rows.Add("TAG::CodeTag", "Code")
        Dim om As New OutputMapping(t, "PartOut", rows.Select())
        Dim maps As New OutputMappingCollection
        maps.Add(om)
        Assert.Same(t, maps("PartOut").DestinationTable)
        ' Index 1 is the second mapping row added, so the mappings keep the order of their rows.
        Assert.Equal("TAG::CodeTag", om.FieldMappings(1).Source)
        Assert.Same(t.Fields("Code"), om.FieldMappings(1).Destination)
    End Sub

    <Fact>
    Public Sub OutputMapping_SkipsARowWithANullColumnAndLoadsTheRest()
        Dim t As Table = PartTable(Table.DataStoreType.XML, "")
        Dim rows As New DataTable
        rows.Columns.Add("Source")
        rows.Columns.Add("Destination")
        rows.Rows.Add("TAG::SerialTag", "Serial")
        ' A DBNull Destination drops only that row; the mapping after it still loads, in order.
        rows.Rows.Add("TAG::ModelTag", DBNull.Value)
        rows.Rows.Add("TAG::CodeTag", "Code")
        Dim om As New OutputMapping(t, "PartOut", rows.Select())
        Assert.Equal({"TAG::SerialTag", "TAG::CodeTag"}, om.FieldMappings.Cast(Of FieldMapping).Select(Function(m) m.Source))
    End Sub

    <Fact>
    Public Sub CrossReference_RenamesRogueColumnsToTheStandard()
        Dim standard As New DataTable
        standard.Columns.Add("Serial")
        standard.Columns.Add("Model")
        Dim rogue As New DataTable
        rogue.Columns.Add("SER_NO")
        rogue.Columns.Add("mdl")
        rogue.Columns.Add("Extra")
        rogue.Rows.Add("S1", "M1", "x")
        Dim xref As New TableCrossReference With {.MappedFields = New ObservableDictionary(Of String, String)}
        ' The mapped names differ in case from the rogue columns (ser_no against SER_NO, MDL
        ' against mdl), so the match must ignore case.
        xref.MappedFields.Add("Serial", "ser_no")
        xref.MappedFields.Add("Model", "MDL")
        Dim normal As DataTable = xref.Normalize(standard, rogue)
        ' The unmapped Extra column keeps its name and its place after the renamed columns.
        Assert.Equal({"Serial", "Model", "Extra"}, normal.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal("M1", normal.Rows(0)("Model"))
        ' The rogue table itself is not renamed, so Normalize can run on it again below.
        Assert.Equal("SER_NO", rogue.Columns(0).ColumnName)
        xref.MappedFields.Remove("Model")
        ' Once Model has no mapping, a standard column without a mapped name raises
        ' KeyNotFoundException.
        Assert.Throws(Of KeyNotFoundException)(Function() xref.Normalize(standard, rogue))
    End Sub

    <Fact>
    Public Sub NormalizedTable_TakesTheTablesConfiguredFields()
        Dim t As Table = PartTable(Table.DataStoreType.XML, "")
        Dim raw As DataTable = PartRow(t, "S1", "M1", 1, 7, #2024-01-02#).Table
        Dim normal As DataTable = GetNormalizedDataTable(t, raw)
        Assert.Equal("Part_Normalized", normal.TableName)
        ' Part_ID and Weight are not in the result, the date now comes before the code, and the
        ' last value is an empty string.
        Assert.Equal({"S1", "M1", #2024-01-02#, 7, ""}, normal.Rows(0).ItemArray)

        ' A row without a date in a date-with-offset column keeps the table.
        Dim offsets As DataTable = raw.Clone()
        ' Only the column type changes; the clone has no rows yet, so DataType can still be set.
        offsets.Columns("Made").DataType = GetType(DateTimeOffset)
        offsets.Rows.Add(Nothing, "S2", "M2", 1, 8, DBNull.Value)
        ' AnswerDialogs hands back what the dialogs showed, so an empty result means the null date
        ' raised no message.
        Assert.Empty(AnswerDialogs(Sub() normal = GetNormalizedDataTable(t, offsets)))
        Assert.Equal({"S2", "M2", DBNull.Value, 8, ""}, normal.Rows(0).ItemArray)
    End Sub
End Class
