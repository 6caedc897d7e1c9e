' Runs one storage contract against an XML file, a SQLite file and a MySQL server. The contract
' covers existence checks and creation, then inserts and counts with criteria. It also covers
' sorted and paged reads, an update given the old and the new row, and a delete or drop. Each test
' builds the Part table from the shared helper with its store type and connection string, and
' compares results by serial. xUnit makes a new class instance for each test, so each test gets
' its own folder and its file stores start empty.
Imports System.ComponentModel
Imports Xunit

Public Class StorageTests
    Private ReadOnly dir As String = NewFolder()

    ''' <summary>
    ''' Wraps one criterion on a named field in a collection, the form that the count, read and
    ''' single-row calls take.
    ''' </summary>
    Private Function Criteria(t As Table, field As String, op As Criterion.CompareType, value As Object) As CriterionCollection
        Dim c As New CriterionCollection
        c.Add(New Criterion(t.Fields(field), op, value))
        Return c
    End Function

    <Fact>
    Public Sub XmlFile_KeepsTheStorageContract()
        Dim t As Table = PartTable(Table.DataStoreType.XML, dir & "Part.xml")
        Dim db As New BeltadorXMLInterface(t.ConnectionString, "", Table.SchemaStyle.Inline) With {.StorageType = Table.DataStoreType.XML}
        Assert.False(db.TableExists(t))
        Assert.True(db.CreateTable(t))
        Assert.True(db.TableExists(t))
        Dim msg As String = ""
        Assert.True(db.CanConnect(msg))
        For i As Integer = 1 To 3
            ' Row i gets serial Si, model M(i Mod 2), weight 1.5i and code i, so S1 and S3 get M1,
            ' S2 gets M0, and the weights are 1.5, 3 and 4.5.
            Assert.True(db.SetData(t, Nothing, PartRow(t, "S" & i, "M" & (i Mod 2), i * 1.5, i, #2024-01-02 03:04:05#.AddDays(i))))
        Next
        Assert.Equal(3L, db.RowsInTable(t))
        ' M1 matches S1 and S3; NotEqual leaves S2 alone.
        Assert.Equal(2L, db.RowsInTable(t, Criteria(t, "Model", Criterion.CompareType.Equal, "M1")))
        Assert.Equal(1L, db.RowsInTable(t, Criteria(t, "Model", Criterion.CompareType.NotEqual, "M1")))
        Dim all As DataTable = db.GetData(t, "Weight", ListSortDirection.Descending)
        Assert.Equal({"S3", "S2", "S1"}, all.AsEnumerable.Select(Function(r) r("Serial").ToString))
        ' With two rows a page, the second page of S1 to S3 holds only S3.
        Dim page2 As DataTable = db.GetData(t, Criteria(t, "Code", Criterion.CompareType.GreaterThan, 0), 2, 2, "Serial", ListSortDirection.Ascending)
        Assert.Equal("S3", page2.Rows.Cast(Of DataRow).Single()("Serial"))
        ' all is sorted by weight descending, so row 2 is S1.
        Dim newer As DataRow = all.Rows(2)
        ' The changed row is a copy in a cloned table, so the original row keeps the values the
        ' store still has for matching.
        Dim changed As DataRow = all.Clone.Rows.Add(newer.ItemArray)
        changed("Model") = "M9"
        Assert.True(db.SetData(t, newer, changed))
        Assert.Equal("M9", db.GetSingleRow(t, Criteria(t, "Serial", Criterion.CompareType.Equal, "S1"), CommandType.Text)("Model"))
        ' StartsWith S2 finds only S2, and the row read back is the one DeleteData is given.
        Assert.True(db.DeleteData(t, db.GetData(t, Criteria(t, "Serial", Criterion.CompareType.StartsWith, "S2"), "", ListSortDirection.Ascending).Rows(0)))
        Assert.Equal(2L, db.RowsInTable(t))
    End Sub

    <Fact>
    Public Sub SQLiteFile_KeepsTheStorageContract()
        Dim t As Table = PartTable(Table.DataStoreType.SQLite, "Data Source=" & dir & "Parts.db")
        Dim db As New BeltadorSQLiteInterface(t.ConnectionString)
        Dim msg As String = ""
        Assert.True(db.CanConnect(msg), msg)
        Assert.False(db.TableExists(t))
        Assert.True(db.CreateTable(t))
        Assert.True(db.TableExists(t))
        ' SQLite also takes a batch of rows in one SetData call.
        Assert.True(db.SetData(t, {PartRow(t, "S1", "M1", 1.5, 1, #2024-01-03#), PartRow(t, "S2", "M0", 3.0, 2, #2024-01-04#)}))
        Assert.True(db.SetData(t, Nothing, PartRow(t, "S3", "M1", 4.5, 3, #2024-01-05#)))
        Dim all As DataTable = db.GetData(t, "Weight", ListSortDirection.Descending)
        Assert.Equal({"S3", "S2", "S1"}, all.AsEnumerable.Select(Function(r) r("Serial").ToString))
        Dim changed As DataRow = all.Clone.Rows.Add(all.Rows(2).ItemArray)
        changed("Model") = "M9"
        Assert.True(db.SetData(t, all.Rows(2), changed))
        ' Of the three rows sorted by serial, this page holds only S3.
        Dim page As DataTable = db.GetData(t, 2, 1, "Serial", ListSortDirection.Ascending)
        Assert.Equal("S3", page.Rows.Cast(Of DataRow).Single()("Serial"))
        Assert.Equal("M9", db.GetData(t, "Serial", ListSortDirection.Ascending).Rows(0)("Model"))
        Assert.Equal(0, db.DropTable(t))
        Assert.False(db.TableExists(t))
    End Sub

    ''' <summary>Against MariaDB on 127.0.0.1 (.ci/run starts it); FENBETRO_MYSQL names another server.</summary>
    <Fact>
    Public Sub MySqlServer_KeepsTheStorageContract()
        Dim cs As String = If(Environment.GetEnvironmentVariable("FENBETRO_MYSQL"), "server=127.0.0.1;port=3306;database=fenbetro_test;uid=fenbetro;pwd=fenbetro;SslMode=None")
        Dim t As Table = PartTable(Table.DataStoreType.MySQL, cs)
        ' A random eight-hex-digit suffix gives each run its own table name, so runs sharing the
        ' server don't collide.
        t.DatabaseName = "Part" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim db As New FenbeTrobase_MySQL(cs)
        Dim msg As String = ""
        Assert.True(db.CanConnect(msg), msg)
        Assert.False(db.TableExists(t))
        Assert.True(db.CreateTable(t))
        ' Everything after the create runs inside Try, so the table is dropped even when an
        ' assertion fails.
        Try
            Assert.True(db.TableExists(t))
            For i As Integer = 1 To 3
                Assert.True(db.SetData(t, Nothing, PartRow(t, "S" & i, "M" & (i Mod 2), i * 1.5, i, #2024-01-02 03:04:05#.AddDays(i))))
            Next
            Assert.Equal(2L, db.RowsInTable(t, Criteria(t, "Model", Criterion.CompareType.Equal, "M1")))
            ' Sorted by weight descending (S3, S2, S1), this page holds only S1, the row updated
            ' next.
            Dim page As DataTable = db.GetData(t, Criteria(t, "Code", Criterion.CompareType.GreaterThan, 0), 2, 1, "Weight", ListSortDirection.Descending)
            Assert.Equal("S1", page.Rows.Cast(Of DataRow).Single()("Serial"))
            Dim changed As DataRow = page.Clone.Rows.Add(page.Rows(0).ItemArray)
            changed("Model") = "M9"
            Assert.True(db.SetData(t, page.Rows(0), changed))
            Assert.Equal("M9", db.GetSingleRow(t, Criteria(t, "Serial", Criterion.CompareType.Equal, "S1"), CommandType.Text)("Model"))
            Assert.True(db.DeleteData(t, db.GetData(t, Criteria(t, "Serial", Criterion.CompareType.Equal, "S2"), "", ListSortDirection.Ascending).Rows(0)))
            Assert.Equal("S3", db.QuickQuery($"SELECT TOP 1 [Serial] FROM dbo.[{t.DatabaseName}] ORDER BY Weight DESC").Tables(0).Rows.Cast(Of DataRow).Single()(0))
            Assert.Equal(2L, db.RowsInTable(t))
        Finally
            db.QuickNonQuery($"DROP TABLE [{t.DatabaseName}]")
        End Try
        ' Checked after Finally, so it confirms that the drop ran.
        Assert.False(db.TableExists(t))
    End Sub
End Class
