/*
 * Checks the importer end to end through its form, and piece by piece through ImportDataAdapter,
 * Util, DataTranslator, DataModel and the readers and writers. The form test fills in real
 * controls and presses buttons through Click. It then reads each written destination back with the
 * reader that Util picks. The other tests build small models with Model and compare them as text
 * with Text: rows are separated by spaces and values by commas.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using IxvaNo;
using IxvaNo.Data;
using IxvaNo.Data.Model;
using IxvaNo.Data.Output;
using IxvaNo.Data.Parsing;
using Xunit;

public class ImporterTests
{
    private static readonly string Data = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TestData");

    /// <summary>
    /// The same two rows, ids 1 and 9, as CSV, XML and JSON, in the order of destination type
    /// indexes 0 to 2. Each destination starts with them so the merge has rows to match.
    /// </summary>
    private static readonly string[] Existing =
    {
        "id,part,qty\n1,Bolt,5\n9,Spring,1\n",
        "<Elements><Element><id>1</id><part>Bolt</part><qty>5</qty></Element><Element><id>9</id><part>Spring</part><qty>1</qty></Element></Elements>",
        "[{\"id\":\"1\",\"part\":\"Bolt\",\"qty\":\"5\"},{\"id\":\"9\",\"part\":\"Spring\",\"qty\":\"1\"}]"
    };

    private static T Find<T>(Form form, string name) where T : Control => (T)form.Controls.Find(name, true).Single();

    // Clicks a button of the form and pumps messages until its handler has written the status line.
    private static void Click(Form form, string button)
    {
        var status = Find<Label>(form, "lblStatus");
        status.Text = "";
        Find<Button>(form, button).PerformClick();
        var watch = Stopwatch.StartNew();
        // Gives up after 30 seconds without failing, leaving a timeout to the asserts that follow.
        while ((status.Text == "" || status.Text == "Importing...") && watch.Elapsed.TotalSeconds < 30)
        {
            Application.DoEvents();
            Thread.Sleep(10);
        }
    }

    [Theory]
    [InlineData(0, "parts.csv"), InlineData(1, "parts.xml"), InlineData(2, "parts.json"), InlineData(5, "parts.xlsx")]
    public void Form_ImportsEachSource_IntoCsvXmlAndJson(int sourceType, string file)
    {
        var context = SynchronizationContext.Current;
        // Form handlers that await resume through this context, which Application.DoEvents in
        // Click then pumps. The previous context is put back in finally.
        SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
        try
        {
            using (var form = new ImporterForm())
            {
                form.Show();
                Find<ComboBox>(form, "cboSourceType").SelectedIndex = sourceType;
                Find<TextBox>(form, "txtSource").Text = Path.Combine(Data, file);
                Click(form, "btnLoadColumns");
                var grid = Find<DataGridView>(form, "gridColumns");
                Assert.Equal("id name qty note", string.Join(" ", grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["Column"].Value)));
                // Row 1 is name, renamed to part, and row 3 is note, dropped, so every output has
                // the columns id part qty.
                grid.Rows[1].Cells["Rename"].Value = "part";
                grid.Rows[3].Cells["Remove"].Value = true;
                Find<CheckBox>(form, "chkMerge").Checked = true;
                Find<TextBox>(form, "txtSourceMergeColumn").Text = "id";
                Find<TextBox>(form, "txtOutputMergeColumn").Text = "id";
                Find<CheckBox>(form, "chkSort").Checked = true;
                Find<TextBox>(form, "txtSortColumn").Text = "qty";
                Find<CheckBox>(form, "chkSortNumeric").Checked = true;

                foreach (var (ext, i) in new[] { ("csv", 0), ("xml", 1), ("json", 2) })
                {
                    var destination = Path.Combine(Path.GetTempPath(), $"ixvano-{Path.GetFileNameWithoutExtension(file)}-{sourceType}.{ext}");
                    File.WriteAllText(destination, Existing[i]);
                    Find<ComboBox>(form, "cboDestinationType").SelectedIndex = i;
                    Find<TextBox>(form, "txtDestination").Text = destination;
                    Click(form, "btnImport");

                    // Runs on the thread pool so that awaits inside Read don't queue on the
                    // WinForms context, which .Result blocks.
                    var written = Task.Run(() => Util.GetSourceFromString(destination, true).Read(destination)).Result;
                    Assert.Equal("id part qty", string.Join(" ", written.GetColumns().Select(c => c.ColumnName)));
                    // Ascending numeric qty gives 1, 10, 75, 250. Id 9 comes only from the
                    // existing file, and id 1 keeps Bolt but takes qty 250 in place of 5.
                    Assert.Equal(new[] { "9,Spring,1", "3,Gear,10", "2,Nut,75", "1,Bolt,250" },
                        written.GetRows().Select(r => string.Join(",", r.Elements.Select(e => e.Value))));
                }
            }
        }
        finally
        {
            SynchronizationContext.SetSynchronizationContext(context);
        }
    }

    [Fact]
    public async Task Import_IntoAFolderThatDoesNotExist_ReturnsNoModel()
    {
        var data = new ImportData { SourceString = Path.Combine(Data, "parts.csv"), HasHeaders = true, DestinationString = Path.Combine(Data, "missing", "out.csv") };
        Assert.Null(await ImportDataAdapter.ProcessData(data));
    }

    [Fact]
    public async Task Import_FromAMissingWorkbook_ReturnsNoModel_AndKeepsTheDestination()
    {
        var destination = Path.Combine(Path.GetTempPath(), "ixvano-kept.csv");
        File.WriteAllText(destination, Existing[0]);
        // Ticks run in this thread's message loop, a modal one included, and close every open form
        // each 100 ms.
        using (var timer = new System.Windows.Forms.Timer { Interval = 100 })
        {
            // Answers the reader's message.
            timer.Tick += (s, e) => Application.OpenForms.Cast<Form>().ToList().ForEach(f => f.Close());
            timer.Start();
            Assert.Null(await ImportDataAdapter.ProcessData(new ImportData { SourceString = Path.Combine(Data, "missing.xlsx"), DestinationString = destination }, "excel", "csv"));
        }
        // The destination still holds exactly what was written before, so the failed import left
        // it untouched.
        Assert.Equal(Existing[0], File.ReadAllText(destination));
    }

    [Fact]
    public void Util_PicksReaderAndWriter_FromTextOrIndex()
    {
        // Expected matching by content: a Database key picks SQL Server, Data Source picks Oracle,
        // and a file name picks by extension.
        Assert.IsType<SqlServerDataSource>(Util.GetSourceFromString("Database=parts;Server=127.0.0.1"));
        Assert.IsType<OracleDataSource>(Util.GetSourceFromString("Data Source=127.0.0.1/XE"));
        // The explicit csv type wins over the .txt extension.
        Assert.IsType<CharacterSeparatedDataSource>(Util.GetSourceFromString("parts.txt", true, "", "csv"));
        // Extensions match ignoring case, and an unknown one such as .dat falls back to JSON.
        Assert.IsType<ExcelDataSource>(Util.GetSourceFromString("parts.XLSX"));
        Assert.IsType<JsonDataSource>(Util.GetSourceFromString("parts.dat"));
        Assert.IsType<OracleDataWriter>(Util.GetWriterFromString("data source=127.0.0.1/XE", "PARTS"));
        Assert.IsType<SqlServerDataWriter>(Util.GetWriterFromInt(3, "Database=parts", "Parts"));
        Assert.IsType<ExcelDataSource>(Util.GetSourceFromInt(5));
        // Index 5 is Excel, which reads but has no writer.
        Assert.Null(Util.GetWriterFromInt(5, "parts.xlsx"));
    }

    /// <summary>
    /// Each string is one row: its row index is its position, its first value goes in column id and
    /// its second in qty.
    /// </summary>
    private static DataModel Model(params string[] rows) => new DataModel
    {
        TableName = "t",
        Elements = rows.SelectMany((r, i) => r.Split(',').Select((v, j) => new DataElement(i, j == 0 ? "id" : "qty", null, v))).ToList()
    };

    private static string Text(DataModel model) => string.Join(" ", model.GetRows().Select(r => string.Join(",", r.Elements.Select(e => e.Value))));

    [Fact]
    public async Task Sort_NumericAndText_OrderDifferently()
    {
        var translator = new DataTranslator();
        // Numeric order gives 9, 10, 100. Text order compares character by character, so "10" <
        // "100" < "9".
        Assert.Equal("b,9 a,10 c,100", Text(await translator.Sort(Model("a,10", "b,9", "c,100"), "qty", true)));
        Assert.Equal("a,10 c,100 b,9", Text(await translator.Sort(Model("a,10", "b,9", "c,100"), "qty")));
    }

    [Fact]
    public void Merge_WithUpdate_ReplacesMatchingRowsInPlace_AndAppendsNewOnes()
    {
        var model = Model("a,1", "b,2", "c,3");
        // b matches on id and is replaced where it stood; d has no match and is appended as row 3.
        model.AcceptChanges(Model("b,20", "d,40"), true, "id", "id");
        Assert.Equal("a,1 b,20 c,3 d,40", Text(model));
        Assert.Equal(new[] { 0, 1, 2, 3 }, model.GetRows().Select(r => r.RowIndex));
    }

    [Fact]
    public void CsvWriter_SeparatesHeaderAndRecordsWithTheSeparatorSet()
    {
        var file = Path.Combine(Path.GetTempPath(), "ixvano-semicolon.csv");
        // The separator set on the writer joins both the header and each record.
        Assert.True(new CharacterSeparatedDataWriter(file) { Separator = ";" }.Write(Model("a,10", "b,9")));
        Assert.Equal(new[] { "id;qty", "a;10", "b;9" }, File.ReadAllLines(file));
    }

    [Fact]
    public void JsonReader_EndsOnARecordWithoutSiblings()
    {
        var file = Path.Combine(Path.GetTempPath(), "ixvano-single.json");
        File.WriteAllText(file, "[{\"sku\": \"A7\", \"qty\": \"3\"}]");
        var read = new JsonDataSource().Read(file);
        // Wait(5000) makes a reader that never finishes fail the test instead of hanging it.
        Assert.True(read.Wait(5000));
        Assert.Equal(new[] { "A7,3" }, read.Result.GetRows().Select(r => string.Join(",", r.Elements.Select(e => e.Value))));
    }
}
