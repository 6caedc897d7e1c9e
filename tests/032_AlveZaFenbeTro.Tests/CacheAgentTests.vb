' Checks that the output cache replays files written as DataSet XML into the table they name, and
' that a file that can't be read is moved into a Failures folder. Each cache file carries its rows
' as Table1 and a DESTINATION table giving the target table's name and connection string. The test
' builds an XML-backed Part table and seeds the cache. It then calls ProcessOutputCache and
' afterwards AttemptFailureRetry, reading the store back after each pass.
Imports System.IO
Imports Xunit

Public Class CacheAgentTests
    ''' <summary>
    ''' Writes one cache file: the row's table renamed Table1, plus a DESTINATION row naming Part
    ''' and its connection string. The schema is written inline so the column types survive the read
    ''' back.
    ''' </summary>
    Private Shared Sub WriteCacheFile(file As String, t As Table, serial As String)
        Dim ds As New DataSet
        Dim row As DataRow = PartRow(t, serial, "M1", 1.5, 1, #2024-01-02#)
        row.Table.TableName = "Table1"
        ds.Tables.Add(row.Table)
        ds.Tables.Add("DESTINATION").Columns.Add("Name")
        ds.Tables("DESTINATION").Columns.Add("ConnectionString")
        ds.Tables("DESTINATION").Rows.Add("Part", t.ConnectionString)
        ' The Failures subfolder may not exist yet, so the folder is made before WriteXml.
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ds.WriteXml(file, XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>The table's rows as read afresh (an XML store keeps what it read for 5 seconds).</summary>
    Private Shared Function Stored(t As Table) As DataTable
        Return New BeltadorXMLInterface(t.ConnectionString, "", Table.SchemaStyle.Inline).GetData(t, "Serial", ComponentModel.ListSortDirection.Ascending)
    End Function

    <Fact>
    Public Sub CachedOutput_IsReplayedIntoItsTable_AndFailuresMovedAsideAndRetried()
        Dim dir As String = UseConfigurationFolder()
        File.WriteAllText(dir & "ManualOperation.xml", "<SEQUENCEOFOPERATIONS />")
        Dim t As Table = PartTable(Table.DataStoreType.XML, dir & "Part.xml")
        t.Database = New BeltadorXMLInterface(t.ConnectionString, "", Table.SchemaStyle.Inline) With {.StorageType = Table.DataStoreType.XML}
        t.Database.CreateTable(t)
        Dim tables As New TableCollection
        tables.Add(t)
        Dim cache As String = Path.Combine(dir, "OutputCache", "Part")
        ' one.xml is valid and broken.xml can't be parsed. two.xml starts inside Failures, so only
        ' the retry pass reaches it.
        WriteCacheFile(Path.Combine(cache, "one.xml"), t, "S1")
        File.WriteAllText(Path.Combine(cache, "broken.xml"), "not xml")
        WriteCacheFile(Path.Combine(cache, "Failures", "two.xml"), t, "S2")

        CacheAgent.GetInstance.ProcessOutputCache(Log.GetInstance, tables, Nothing, False, Function(s) s)
        ' Only S1 lands on the first pass: two.xml sits in Failures, which this pass leaves alone,
        ' and broken.xml is moved there rather than stopping the run.
        Assert.Equal({"S1"}, Stored(t).AsEnumerable.Select(Function(r) r("Serial")))
        Assert.False(File.Exists(Path.Combine(cache, "one.xml")))
        Assert.True(File.Exists(Path.Combine(cache, "Failures", "broken.xml")))

        ' The unreadable file left in Failures stays there; the retry pass goes on to the others.
        CacheAgent.GetInstance.AttemptFailureRetry(Log.GetInstance, tables)
        Assert.Equal({"S1", "S2"}, Stored(t).AsEnumerable.Select(Function(r) r("Serial")))
        Assert.False(File.Exists(Path.Combine(cache, "Failures", "two.xml")))
        Assert.True(File.Exists(Path.Combine(cache, "Failures", "broken.xml")))
    End Sub
End Class
