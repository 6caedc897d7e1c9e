/*
 * Shows the sniffer leak-test results of one selected circuit record. When the bound record
 * changes, LoadRecords fetches that circuit's rows over HTTP from Host and Port and turns them
 * into SnifferDataRecord objects. It stores them in LoadedRecords, whose setter raises change
 * notifications for the derived name, global rate and pass flag. SelectedTable, Host and Port must
 * already be set when SelectedRecord changes, because only the record's change callback starts a
 * load. Two commands act on the loaded set: ShowImage opens a points map filled from a clone of
 * the matching test in the static Repo, and DownloadData writes an Excel workbook with tables and
 * a combined bar and line chart.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Xml;
using AlveZa.FenbeTro;
using AlveZa.Global;
using MeldeNor.SnifferTests.Ui;
using MeldeNor.SnifferTests.Ui.Utilities;
using Microsoft.Win32;
using OfficeOpenXml;
using OfficeOpenXml.Drawing.Chart;
using OfficeOpenXml.Style;
using OfficeOpenXml.Table;
using PropertyChanged;

namespace MeldeNor.SnifferTests.Viewer;

/// <summary>
///     Interaction logic for RecordViewer.xaml
/// </summary>
public partial class RecordViewer : UserControl, INotifyPropertyChanged
{
    public RecordViewer()
    {
        InitializeComponent();
        // Both commands ignore their command parameter and act on whatever LoadedRecords holds
        // when they are invoked.
        ShowImage = new RelayCommand(_ => HandleImage());
        DownloadData = new RelayCommand(_ => HandleData());
    }

    /// <summary>
    /// Shared by all instances; HandleImage looks up the test definition here by name and does
    /// nothing while it is null.
    /// </summary>
    public static SnifferTestRepoBase Repo { get; set; }

    public ICommand ShowImage { get; set; }

    public ICommand DownloadData { get; set; }

    /// <summary>
    /// Builds the workbook in memory, asks for a file name, then saves the workbook and opens the
    /// file; any exception ends the export and is written to the console.
    /// </summary>
    private void HandleData()
    {
        try
        {
            List<SnifferExcelRecord> orderedRecords = LoadedRecords
                .OrderBy(r => r.Index)
                .Select(r => r.ToExcelRecord())
                .ToList();
            // The blank record takes the first row of the loaded range, which the table added
            // below uses as its header row; the property loop further down gives those cells their
            // names, so data starts on row 2.
            orderedRecords.Insert(0, new SnifferExcelRecord());
            using ExcelPackage package = new ExcelPackage();
            ExcelWorksheet worksheet = package.Workbook.Worksheets.Add("Sniffer Test");
            SaveFileDialog saveFileDialog = new SaveFileDialog
            {
                AddExtension = true,
                DefaultExt = "xlsx",
                FileName = TestName
            };
            // Cancelling the dialog returns before anything is written to disk.
            if (!(saveFileDialog.ShowDialog() ?? false))
            {
                return;
            }
            // Loads one row per record from A1; with five records plus the blank one the range is
            // A1:H6, one column per SnifferExcelRecord property.
            ExcelRangeBase table = worksheet.Cells["A1"].LoadFromCollection(orderedRecords);
            // Offset(0, 0, rows, cols) spans the whole loaded range; for A1:H6 that is 6 rows and
            // 8 columns.
            ExcelTable sniffData = worksheet.Tables.Add(
                table.Offset(0, 0, table.End.Row - table.Start.Row + 1, table.End.Column - table.Start.Column + 1),
                "Sniff_Data");
            table.Style.HorizontalAlignment = ExcelHorizontalAlignment.Left;
            sniffData.ShowRowStripes = true;
            sniffData.TableStyle = TableStyles.Medium9;

            // Names the table columns by position from the property list, turning the blank first
            // row into readable headers.
            for (int i = 0; i < typeof(SnifferExcelRecord).GetProperties().Length; i++)
            {
                PropertyInfo propertyInfo = typeof(SnifferExcelRecord).GetProperties()[i];
                sniffData.Columns[i].Name = propertyInfo.Name;
            }

            worksheet.Cells[worksheet.Dimension.Address].AutoFitColumns();
            ExcelChart chart = worksheet.Drawings.AddChart(TestName, eChartType.ColumnClustered);
            chart.Legend.Position = eLegendPosition.Bottom;
            chart.YAxis.Title.Text = $"Point Rate ({SelectedUnits})";
            chart.YAxis.Title.Font.Size = 12;
            chart.XAxis.Title.Text = "Point Name";
            chart.XAxis.Title.Font.Size = 12;

            // Anchors the chart just below the last table row so it does not cover the data.
            chart.SetPosition(table.End.Row + 2, 0, 0, 0);
            chart.SetSize(800, 600);
            // Bars take their values from column offset 3 (ActualRate in the declared property
            // order) and their categories from offset 1 (PointName), over End.Row - 1 rows
            // starting at row 2; a table ending on row 6 gives rows 2 to 6, skipping the header
            // row.
            chart.Series.Add(table.Offset(1, 3, table.End.Row - 1, 1), table.Offset(1, 1, table.End.Row - 1, 1)).Header =
                "Point Leak Rate";
            // Adds a line series for MaxRate (offset 4) on the same plot; as the second series in
            // the chart its idx is 1, which the colour call targets.
            ExcelChart maxChart = chart.PlotArea.ChartTypes.Add(eChartType.Line);
            maxChart.Series.Add(table.Offset(1, 4, table.End.Row - 1, 1), table.Offset(1, 1, table.End.Row - 1, 1)).Header =
                "Maximum Individual Leak Rate";
            ConversionExtension.SetLineChartColor(maxChart, 1, Colors.IndianRed);
            // A preset global rate above -1 means a global limit exists; otherwise only the
            // per-point series are drawn.
            if (SelectedRecord.PresetGlobalLeakRate > -1f)
            {
                // For each row, sums ActualRate over all rows whose Index is not greater, giving a
                // running total beside a constant limit column; rates 1, 2 and 3 at indices 0, 1
                // and 2 yield 1, 3 and 6. The value computed for the blank first row lands in the
                // header row and is replaced by the column name.
                var globalLeakRecords = orderedRecords.Select(r => new { MaxGlobalLeakRate = SelectedRecord.PresetGlobalLeakRate, GlobalLeakRate = orderedRecords.Sum(@record => @record.Index <= r.Index ? @record.ActualRate : 0) }).ToList();
                // Placed at J1, to the right of the eight-column main table with one empty column
                // between them.
                ExcelRangeBase globalTable = worksheet.Cells["J1"].LoadFromCollection(globalLeakRecords);
                ExcelTable globalData = worksheet.Tables.Add(
                    globalTable.Offset(0, 0, globalTable.End.Row - globalTable.Start.Row + 1, globalTable.End.Column - globalTable.Start.Column + 1),
                    "Sniff_Data2");
                globalTable.Style.HorizontalAlignment = ExcelHorizontalAlignment.Left;
                globalData.ShowRowStripes = true;
                globalData.TableStyle = TableStyles.Medium9;
                globalData.Columns[0].Name = "Maximum Global Leak Rate";
                globalData.Columns[1].Name = "Global Leak Rate";

                // Autofit runs again because the second table widens the used range.
                worksheet.Cells[worksheet.Dimension.Address].AutoFitColumns();
                ExcelChart maxGlobal = chart.PlotArea.ChartTypes.Add(eChartType.Line);
                // The limit line reuses the point names from the main table as categories, which
                // lines up because both tables come from orderedRecords and have the same row
                // count; as the third series its idx is 2.
                maxGlobal.Series.Add(globalTable.Offset(1, 0, globalTable.End.Row - 1, 1), table.Offset(1, 1, table.End.Row - 1, 1)).Header = "Maximum Global Leak Rate";
                ConversionExtension.SetLineChartColor(maxGlobal, 2, Colors.Orange);
                // This fourth series (idx 3) gets no colour call and keeps the chart style's
                // colour.
                ExcelChart global = chart.PlotArea.ChartTypes.Add(eChartType.Line);
                global.Series.Add(globalTable.Offset(1, 1, globalTable.End.Row - 1, 1), table.Offset(1, 1, table.End.Row - 1, 1)).Header = "Global Point Leak Rate";
            }

            chart.Style = eChartStyle.Style19;

            worksheet.View.ShowGridLines = true;
            // Formulas are evaluated before the package is saved over the chosen path.
            worksheet.Calculate();
            package.SaveAs(new FileInfo(saveFileDialog.FileName));
            System.Diagnostics.Process.Start(saveFileDialog.FileName);
        }
        catch (Exception e)
        {
            Console.WriteLine(e);
        }
    }

    /// <summary>
    /// Fills a copy of the repository test with the loaded results and shows it in a new 800 by 600
    /// window; it returns without a window when Repo, the test name or the records are missing, and
    /// any exception is discarded.
    /// </summary>
    private void HandleImage()
    {
        try
        {
            string testName = TestName;
            if (Repo == null || testName == null) return;

            SnifferTest test = Repo.Values.FirstOrDefault(v => v.Name == testName);
            if (LoadedRecords == null) return;
            // Cloning keeps the changes below off the shared test held in Repo.
            test = test.Clone();
            test.CurrentPointIndex = -1;
            test.Unit = LoadedRecords == null ? test.Unit : LoadedRecords?.FirstOrDefault()?.Units;
            test.CurrentActualRate = -1;

            // Points and records are both sorted by Index and then paired by position, so the n-th
            // point receives the n-th record whatever the Index values themselves are.
            test.Points = new System.Collections.ObjectModel.ObservableCollection<SnifferPoint>(
                test.Points.OrderBy(p => p.Index)
            );

            List<SnifferDataRecord> records = LoadedRecords.OrderBy(r => r.Index).ToList();
            for (int index = 0; index < test.Points.Count; index++)
            {
                // Points without a matching record are replaced by null rather than removed, so
                // the collection keeps its length; three points with two records leave the third
                // slot null.
                if (index >= records.Count)
                {
                    test.Points[index] = null;
                    continue;
                }

                test.Points[index].ActualRate = records[index].ActualRate;
                test.Points[index].MinRate = records[index].MinRate;
                test.Points[index].MaxRate = records[index].MaxRate;
                // The global values are the same on every pass; because they are set inside the
                // loop, a test with no points keeps the clone's values.
                test.GlobalLeakRate = SelectedRecord.PresetGlobalLeakRate;
                test.CurrentGlobalLeakRate = SelectedGlobalLeakRate;
                // LoadRecords stores -1 for missing coordinates, so only records with both
                // coordinates replace the location; other points keep the location from the
                // repository test.
                if (records[index].PointX >= 0 && records[index].PointY >= 0)
                {
                    test.Points[index].Location = new Point(records[index].PointX, records[index].PointY);
                }
            }

            Window window = new Window();
            window.Width = 800;
            window.Height = 600;
            PointsMap viewBox = new() { Test = test, DisplayMode = true };
            window.Content = viewBox;
            window.Show();
        }
        catch (Exception e)
        {
        }
    }

    /// <summary>
    /// XAML bindings set the value through SetValue directly, so this callback rather than the CLR
    /// setter is where a record change triggers LoadRecords.
    /// </summary>
    public static readonly DependencyProperty SelectedRecordProperty = DependencyProperty.Register(
        name: "SelectedRecord", propertyType: typeof(CircuitRecord), ownerType: typeof(RecordViewer),
        typeMetadata: new PropertyMetadata(null, (sender, args) =>
        {
            (sender as RecordViewer)?.NotifyOfChange(nameof(SelectedRecord));
            (sender as RecordViewer)?.LoadRecords();
        }));


    /// <summary>
    /// Changing the table only notifies and does not reload, so a new table takes effect on the
    /// next record change.
    /// </summary>
    public static readonly DependencyProperty SelectedTableProperty = DependencyProperty.Register(
        name: "SelectedTable", propertyType: typeof(Table), ownerType: typeof(RecordViewer),
        typeMetadata: new PropertyMetadata(null, (sender, args) =>
        {
            (sender as RecordViewer)?.NotifyOfChange(nameof(SelectedTable));
        }));

    public string? TestName
    {
        get
        {
            // Name of whichever record the set yields first; null when nothing is loaded.
            if (LoadedRecords != null && LoadedRecords.Count > 0)
            {
                return LoadedRecords?.FirstOrDefault()?.Name;
            }

            return null;
        }
        set
        {
            if (string.Equals(TestName, value, StringComparison.Ordinal))
            {
                return;
            }

            throw new NotImplementedException();
        }
    }


    public bool SelectedGlobalLeakPass
    {
        get
        {
            // True when no global limit is preset (-1 or below) or the positive-rate sum stays at
            // or under the limit, e.g. sum 1.7 against limit 2.0; false while records or the
            // selected record are missing.
            if (LoadedRecords != null && SelectedRecord != null)
            {
                return SelectedRecord.PresetGlobalLeakRate <= -1f || SelectedGlobalLeakRate <= SelectedRecord.PresetGlobalLeakRate;
            }

            return false;
        }
        set
        {
            if (SelectedGlobalLeakPass == value)
            {
                return;
            }

            throw new NotImplementedException();
        }
    }

    public float SelectedGlobalLeakRate
    {
        // Adds only positive rates, so untested points with negative rates do not lower the total:
        // rates 0.5, -1 and 1.2 give 1.7, and no loaded set gives 0.
        get => LoadedRecords?.Where(x => x.ActualRate > 0).Sum(x => x.ActualRate) ?? 0;
        set
        {
            if (SelectedGlobalLeakRate == value)
            {
                return;
            }

            throw new NotImplementedException();
        }
    }

    public string SelectedUnits
    {
        get
        {
            // Units of the first record, or empty text when nothing is loaded; the exported chart
            // uses it in its axis title.
            if (LoadedRecords == null || LoadedRecords.Count <= 0)
            {
                return "";
            }

            return LoadedRecords?.FirstOrDefault()?.Units;
        }

        set
        {
            if (string.Equals(SelectedUnits, value, StringComparison.Ordinal))
            {
                return;
            }

            throw new NotImplementedException();
        }
    }

    public HashSet<SnifferDataRecord> LoadedRecords
    {
        get => _loadedRecords;
        set
        {
            // Equals on two sets compares references, so assigning the same instance raises
            // nothing, while a new set notifies the properties derived from it.
            if (Equals(_loadedRecords, value))
            {
                return;
            }

            _loadedRecords = value;
            NotifyOfChange(nameof(LoadedRecords));
            NotifyOfChange(nameof(TestName));
            NotifyOfChange(nameof(SelectedGlobalLeakRate));
            NotifyOfChange(nameof(SelectedGlobalLeakPass));
        }
    }

    public SnifferDataRecord SelectedSnifferRecord
    {
        get => _selectedSnifferRecord;
        set
        {
            if (Equals(_selectedSnifferRecord, value))
            {
                return;
            }

            _selectedSnifferRecord = value;
            NotifyOfChange(nameof(SelectedSnifferRecord));
        }
    }

    public CircuitRecord SelectedRecord
    {
        get => GetValue(SelectedRecordProperty) as CircuitRecord;
        set
        {
            if (Equals(SelectedRecord, value))
            {
                return;
            }

            SetValue(SelectedRecordProperty, value);
            NotifyOfChange(nameof(SelectedRecord));
        }
    }

    public Table SelectedTable
    {
        get => GetValue(SelectedTableProperty) as Table;
        set
        {
            if (SelectedTable == value)
            {
                return;
            }

            SetValue(SelectedTableProperty, value);
            NotifyOfChange(nameof(SelectedTable));
        }
    }

    public string Host
    {
        get => _host;
        // Host and Port are inserted into the request URL unchanged.
        set
        {
            if (string.Equals(_host, value, StringComparison.Ordinal))
            {
                return;
            }

            _host = value;
            NotifyOfChange(nameof(Host));
        }
    }

    public string Port
    {
        get => _port;
        set
        {
            if (string.Equals(_port, value, StringComparison.Ordinal))
            {
                return;
            }

            _port = value;
            NotifyOfChange(nameof(Port));
        }
    }

    private void LoadRecords()
    {
        // Both the table and the record are needed; otherwise LoadedRecords is left as it was.
        if (SelectedTable == null) return;
        if (SelectedRecord == null) return;

        try
        {
            HashSet<SnifferDataRecord> data = new HashSet<SnifferDataRecord>();
            // Selects only rows whose CircuitId field equals the selected record's Id.
            CriterionCollection criteria = new CriterionCollection
            {
                new Criterion(SelectedTable.Fields["CircuitId"], Criterion.CompareType.Equal,
                    SelectedRecord.Id)
            };
            // The criteria travel base64-encoded in the query string, and the table's date field
            // is sent as SortField.
            string requestString = "http://" + Host + ":" + Port + "/GetData?Table=" + SelectedTable.Name + "&Criteria=" +
                                   Functions.SerializeToBase64(criteria) + "&SortField=" + SelectedTable.DateField;
            DataSet responseSet = new DataSet();
            // Reading the schema first gives the response columns their types, which the int and
            // bool casts on ResponseStatus and ObjectCompressed below need.
            responseSet.ReadXmlSchema(new StringReader(
                "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"BeltaDor_Response\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Response\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"OriginalRequest\" type=\"xs:string\" />              <xs:element name=\"RequestGUID\" type=\"xs:string\" />              <xs:element name=\"ResponseStatus\" type=\"xs:int\" />              <xs:element name=\"ObjectClass\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"ObjectVersion\" type=\"xs:decimal\" nillable=\"true\" />              <xs:element name=\"ObjectData\" type=\"xs:string\" />              <xs:element name=\"ObjectCompressed\" type=\"xs:boolean\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
            // The XML is fetched straight from the request URL with DTD processing prohibited.
            using (XmlReader reader = XmlReader.Create(requestString, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit }))
            {
                responseSet.ReadXml(reader);
            }
            // Only status 1 is handled; any other status leaves LoadedRecords unchanged.
            if ((int)responseSet.Tables[0].Rows[0]["ResponseStatus"] == 1)
            {
                DataSet recordSet = new DataSet();
                string? objectData = responseSet.Tables[0].Rows[0]["ObjectData"] as string;
                // ObjectCompressed tells which base64 decoder turns ObjectData into a DataSet.
                if ((bool)responseSet.Tables[0].Rows[0]["ObjectCompressed"])
                    recordSet = Functions.DeserializeCompressedObjectFromBase64(objectData) as DataSet;
                else
                    recordSet = Functions.DeserializeFromBase64(objectData) as DataSet;

                if (recordSet != null)
                {
                    // A payload that is not a DataSet stores an empty set, but a null row
                    // collection returns without storing anything.
                    var rows = recordSet.Tables[0]?.Rows;
                    if (rows == null) return;

                    // Database nulls become "N/A" for the point name and -1 for the coordinates,
                    // the value HandleImage checks before setting a location.
                    foreach(var item in rows.Cast<DataRow>().Select(row => new SnifferDataRecord()
                    {
                        ResultId = Convert.ToInt64(row["ResultId"]),
                        CircuitId = Convert.ToInt64(row["CircuitId"]),
                        Name = row["Name"].ToString(),
                        ActualRate = Convert.ToSingle(row["ActualRate"]),
                        AllowedTime = Convert.ToSingle(row["AllowedTime"]),
                        ActualTime = Convert.ToSingle(row["ActualTime"]),
                        MinRate = Convert.ToSingle(row["MinRate"]),
                        MaxRate = Convert.ToSingle(row["MaxRate"]),
                        Index = Convert.ToInt32(row["Index"]),
                        Units = row["Units"].ToString(),
                        PointName = row["PointName"] == DBNull.Value ? "N/A" : row["PointName"].ToString(),
                        PointX = row["PointX"] == DBNull.Value ? -1 : Convert.ToSingle(row["PointX"]),
                        PointY = row["PointY"] == DBNull.Value ? -1 : Convert.ToSingle(row["PointY"])
                    }).OrderBy(r => r.Index))
                    {
                        // Records compare equal on CircuitId and Index, so a later row with the
                        // same Index is dropped and the first one kept.
                        data.Add(item);
                    }
                }

                LoadedRecords = data;
            }
        }
        catch (Exception e)
        {
            // Any failure, network or parsing, stores an empty set, which clears the previous
            // circuit's results.
            Console.WriteLine(e);
            LoadedRecords = new HashSet<SnifferDataRecord>();
        }
    }

    public event PropertyChangedEventHandler? PropertyChanged;

    private void NotifyOfChange([System.Runtime.CompilerServices.CallerMemberName]
        string propertyName = "")
    {
        PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
    }

    private HashSet<SnifferDataRecord> _loadedRecords;
    private string _host;
    private string _port;
    private SnifferDataRecord _selectedSnifferRecord;

    /// <summary>
    /// Each access builds a new brush from its hex colour string.
    /// </summary>
    public static SolidColorBrush Pass => (SolidColorBrush)(new BrushConverter().ConvertFrom("#0F0AEE0A"));
    public static SolidColorBrush Fail => (SolidColorBrush)(new BrushConverter().ConvertFrom("#0FEE0A0A"));
}

public static class ConversionExtension
{
    /// <summary>
    /// Copies only the fields shown in the export, leaving out the ids, test name and coordinates.
    /// </summary>
    public static SnifferExcelRecord ToExcelRecord(this SnifferDataRecord sr)
    {
        return new SnifferExcelRecord()
        {
            Index = sr.Index,
            PointName = sr.PointName,
            MinRate = sr.MinRate,
            ActualRate = sr.ActualRate,
            MaxRate = sr.MaxRate,
            AllowedTime = sr.AllowedTime,
            ActualTime = sr.ActualTime,
            Units = sr.Units
        };
    }

    /// <summary>
    /// Colours one line series by editing the chart XML: it appends spPr/ln/solidFill/srgbClr to
    /// the matching series with the colour as six hex digits, so IndianRed (205, 92, 92) becomes
    /// CD5C5C and alpha is dropped.
    /// </summary>
    public static void SetLineChartColor(this ExcelChart chart, int idx, Color color)
    {
        XmlDocument chartXml = chart.ChartXml;
        // The drawing namespace comes from the package's prefix map and the chart namespace from
        // the chart document's root element.
        string xdefaultNamespace = chart.WorkSheet.Drawings.NameSpaceManager.LookupNamespace("a");
        string cdefaultNamespace = chartXml.DocumentElement.NamespaceURI;
        XmlNamespaceManager ns = new XmlNamespaceManager(chartXml.NameTable);
        ns.AddNamespace("a", xdefaultNamespace);
        ns.AddNamespace("c", cdefaultNamespace);

        // The idx counts series across the whole chart, not within one line chart, so 1 is the
        // second series added.
        XmlNode ser = chart.ChartXml.SelectSingleNode(
            string.Format(
                "c:chartSpace/c:chart/c:plotArea/c:lineChart/c:ser[c:idx[@val='{0}']]",
                idx), ns);

        XmlNode srgbClr = chartXml.CreateNode(XmlNodeType.Element, "srgbClr", xdefaultNamespace);
        XmlAttribute val = chartXml.CreateAttribute("val");
        val.Value = $"{color.R:X2}{color.G:X2}{color.B:X2}";
        srgbClr.Attributes.Append(val);
        XmlNode solidFill = chartXml.CreateNode(XmlNodeType.Element, "solidFill", xdefaultNamespace);
        solidFill.AppendChild(srgbClr);
        XmlNode ln = chartXml.CreateNode(XmlNodeType.Element, "ln", xdefaultNamespace);
        ln.AppendChild(solidFill);
        XmlNode spPr = chartXml.CreateNode(XmlNodeType.Element, "spPr", cdefaultNamespace);
        spPr.AppendChild(ln);
        ser.AppendChild(spPr);
    }
}

/// <summary>
/// Property declaration order fixes the exported column order, which the column offsets 3 and 4 in
/// HandleData depend on.
/// </summary>
public class SnifferExcelRecord
{
    public int Index { get; set; }

    public string PointName { get; set; }

    public float MinRate { get; set; }

    public float ActualRate { get; set; }

    public float MaxRate { get; set; }

    public float AllowedTime { get; set; }

    public float ActualTime { get; set; }

    public string Units { get; set; }
}
