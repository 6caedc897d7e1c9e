' Checks that a Table built from the Part rows of the test Table.xml becomes a DataTable with its
' name, column types and key, and how two Tables compare. It also checks that adding the Cycle
' definition to the table dataset, with its dialogs answered, fills in its fields and writes an
' XML store with an inline schema.
Imports System.IO
Imports Xunit

Public Class TableTests
    <Fact>
    Public Sub Table_FromRowsToDataTableAndEquals()
        Dim t As Table = PartTable(Table.DataStoreType.XML, "a.xml")
        Dim dt As DataTable = t.ToDataTable()
        Assert.Equal("Part", dt.TableName)
        Assert.Equal(GetType(DateTime), dt.Columns("Made").DataType)
        Assert.Equal({"Serial"}, dt.PrimaryKey.Select(Function(c) c.ColumnName))
        Dim other As Table = PartTable(Table.DataStoreType.XML, "b.xml")
        ' The two differ only in their store file name, yet compare equal, so that file name plays
        ' no part in equality.
        Assert.True(t = other)
        other.Fields("Weight").DataType = GetType(Single)
        Assert.False(t.Equals(other))
    End Sub

    <Fact>
    Public Sub SystemTableDefinition_IsAddedAndItsStoreCreated()
        ' Ties the configuration data path to a new empty folder, so the special path prefix in
        ' the connection string resolves there and CycleData.xml does not yet exist.
        Dim dir As String = UseConfigurationFolder()
        Dim ds As DataSet = TableSet()
        Dim cycle As DataRow = ds.Tables("Table").Rows.Add("Cycle", "Cycle", "Cycles", Table.DataStoreType.XML, CommandType.Text, "Cycle_ID",
                                                           Table.AppendMethods.InsertCreateNew, "%%SPECIAL::CONFIGURATIONDATAPATH%%CycleData.xml", Table.SchemaStyle.Inline, "", False)
        ' A field row already tied to the Cycle table, so the call starts from an existing
        ' definition rather than an empty one.
        ds.Tables("Field").Rows.Add("Old", "Old Field", "System.String", "", cycle("Table_Id"))
        Dim result As Boolean
        ' No answer function is given, so each modal window is closed as it appears and only its
        ' texts are kept.
        Dim shown As List(Of String) = AnswerDialogs(Sub() result = Table.AddCycleDefinitionToTableDataset(ds))
        Assert.True(result)
        Assert.Contains(shown, Function(s) s.Contains("it will be created"))
        Assert.Equal(8, ds.Tables("Field").Select("Table_Id=" & cycle("Table_Id")).Length)
        Dim stored As New DataSet
        ' Single fails unless exactly one such file was written; ReadSchema rebuilds the key and
        ' column types from the schema stored inline.
        stored.ReadXml(Directory.GetFiles(dir).Single(Function(f) Path.GetFileName(f) = "CycleData.xml"), XmlReadMode.ReadSchema)
        Assert.Equal({"Cycle_ID"}, stored.Tables("Cycle").PrimaryKey.Select(Function(c) c.ColumnName))
        Assert.Equal(GetType(Boolean), stored.Tables("Cycle").Columns("IsRunThisModel").DataType)
    End Sub
End Class
