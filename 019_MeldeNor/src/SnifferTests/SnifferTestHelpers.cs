/*
 * Turns a SnifferTest's points into stored or controller-side data and back.
 * WriteToOutputCacheByTable writes one schema-bearing XML file per point, each holding a
 * DESTINATION row for the target table plus a single-row table built from getTestValuesMap.
 * WriteToDatabase inserts one SnifferResult row per point. SetCurrentIndex and SetActualValues
 * read tag values into the test, and SetActualValues uses the CurrentPointIndex that
 * SetCurrentIndex sets. WritePresets goes the other way and hands the changed tags to a
 * caller-supplied writer, while Save and Load round-trip a whole list of tests through XML files
 * under the same root name.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using AlveZa.FenbeTro;
using AlveZa.Components.Tags;
using AlveZa.Redirect;

namespace MeldeNor.SnifferTests
{
    public static class SnifferTestHelpers
    {
        public static void WriteToOutputCacheByTable(this SnifferTest test, int circuitId, string dataPath,
                                                          Table table)
        {
            // Any exception raised while building or writing the files, including file-system
            // errors, is reported through ErrorConsumer instead of reaching the caller. The return
            // gives no sign of whether any file was written.
            try
            {
                // One DataSet is reused for every file: DESTINATION stays in it, while the point
                // table is added and removed on each pass.
                var dataSet = new DataSet();

                // DESTINATION
                var destinationTable = dataSet.Tables.Add("DESTINATION");
                destinationTable.Columns.Add("Name").DataType = typeof(string); 
                destinationTable.Columns.Add("DatabaseName").DataType = typeof(string); 
                destinationTable.Columns.Add("Display").DataType = typeof(string); 
                destinationTable.Columns.Add("ConnectionString").DataType = typeof(string); 
                var destinationTableRow = destinationTable.NewRow();
                destinationTableRow["Name"] = table.Name;
                destinationTableRow["DatabaseName"] = table.DatabaseName;
                destinationTableRow["Display"] = table.Display;
                destinationTableRow["ConnectionString"] = table.ConnectionString;
                destinationTable.Rows.Add(destinationTableRow);
                
                var tbl = new DataTable();

                // Column names and types come from the values of point 0. An empty Points list
                // makes this lookup throw into the catch, and so does a null value such as an
                // unset Name, because GetType is then called on null.
                var valueMap = getTestValuesMap(test, circuitId);
                for (int i = 0; i < valueMap.Count; i++)
                    tbl.Columns.Add(valueMap.ElementAt(i).Key).DataType = valueMap.ElementAt(i).Value.GetType();

                // Each pass writes a separate file containing DESTINATION plus exactly one row for
                // the point at index.
                for (int index = 0; index < test.Points.Count; index++)
                {
                    var dataRow = tbl.NewRow();

                    // This uses the same keys as the column pass, so every key here matches an
                    // existing column.
                    valueMap = getTestValuesMap(test, circuitId, index);
                    for (int i = 0; i < valueMap.Count; i++)
                        dataRow[valueMap.ElementAt(i).Key] = valueMap.ElementAt(i).Value;

                    tbl.Rows.Add(dataRow);
                    // A DataTable can belong to only one DataSet at a time. The Remove calls at
                    // the end of the pass let this Add succeed again on the next pass.
                    dataSet.Tables.Add(tbl);

                    // save data to folder output cache
                    var outputCacheFolderTemp = Path.Combine(dataPath, "OutputCache", table.Name);
                    if (!Directory.Exists(outputCacheFolderTemp))
                    {
                        Directory.CreateDirectory(outputCacheFolderTemp);
                    }
                    // Example: table Leak, point 2 and circuit 7 give Leak_2_7_<ticks>.xml, and
                    // the tick suffix separates repeated saves of the same point. WriteSchema
                    // stores the column types, so the file reads back typed.
                    dataSet.WriteXml($"{outputCacheFolderTemp}\\{table.Name}_{index}_{circuitId}_{DateTime.Now.Ticks}.xml",
                        XmlWriteMode.WriteSchema);

                    // Removing the row and detaching the table leaves the DataSet holding only
                    // DESTINATION before the next point.
                    tbl.Rows.Remove(dataRow);
                    dataSet.Tables.Remove(tbl);
                }
            }
            catch (Exception ex)
            {
                ErrorConsumer.Consume(new DirectedError("Failed to save sniffer data!", ex));
            }
            
        }

        /// <param name="index">Index in <see cref="SnifferTest.Points"/> to take data from</param>
        private static Dictionary<string, object> getTestValuesMap(SnifferTest test, int circuitId, int index = 0)
        {
            // The keys double as column names in WriteToOutputCacheByTable, so adding or renaming
            // a key changes the cache file's columns. With the default index 0, this throws if
            // Points is empty.
            return new Dictionary<string, object>()
            {
                ["CircuitId"] = circuitId,
                ["Name"] = test.Name, 
                ["ActualRate"] = test.Points[index].ActualRate,
                ["AllowedTime"] = test.Points[index].AllowedTime,
                ["ActualTime"] = test.Points[index].ActualTime,
                ["MinRate"] = test.Points[index].MinRate,
                ["MaxRate"] = test.Points[index].MaxRate,
                ["Units"] = test.Unit,
                ["Index"] = test.Points[index].Index,
                ["PointName"] = test.Points[index].Name,
                ["PointX"] = test.Points[index].Location.X,
                ["PointY"] = test.Points[index].Location.Y
            };
        }

        /// <summary>
        /// Writes the <see cref="SnifferTest"/> result points to the database.
        /// </summary>
        /// <param name="test">Test to save to the database.</param>
        /// <param name="circuitId">Database id for the circuit the test was run for.</param>
        /// <param name="connectionString">Database connection string.</param>
        public static void WriteToDatabase(this SnifferTest test, int circuitId, string connectionString)
        {
            // All points share one open connection, but each insert runs as its own command. An
            // exception at point k leaves rows 0 to k-1 inserted and propagates to the caller,
            // unlike the cache writer. PointName and the location coordinates written to the cache
            // file are not part of this row.
            using (var db = new SqlConnection(connectionString))
            {
                // Insert each point as a record into the db.
                string sql = @"INSERT INTO SnifferResult (
                      [CircuitId],
                      [Name], 
                      [ActualRate],  
                      [MinRate], 
                      [MaxRate],
                      [ActualTime],
                      [AllowedTime],
                      [Index],
                      [Units]
                    ) VALUES (
                      @circuitId,
                      @name,
                      @actualRate,
                      @minRate, 
                      @maxRate, 
                      @actualTime,
                      @allowedTime, 
                      @index,
                      @units
                    )";

                db.Open();

                foreach (var point in test.Points)
                {
                    // A fresh command per point avoids clearing parameters between inserts.
                    // AddWithValue infers each SQL type from the runtime value.
                    using (var command = new SqlCommand(sql, db))
                    {
                        command.Parameters.AddWithValue("@circuitId", circuitId);
                        command.Parameters.AddWithValue("@name", test.Name);
                        command.Parameters.AddWithValue("@actualRate", point.ActualRate);
                        command.Parameters.AddWithValue("@minRate", point.MinRate);
                        command.Parameters.AddWithValue("@maxRate", point.MaxRate);
                        command.Parameters.AddWithValue("@actualTime", point.ActualTime);
                        command.Parameters.AddWithValue("@allowedTime", point.AllowedTime);
                        command.Parameters.AddWithValue("@index", point.Index);
                        command.Parameters.AddWithValue("@units", test.Unit);

                        command.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// Sets <see cref="SnifferTest.CurrentActualRate"/> based on <see cref="TagList"/> values.
        /// </summary>
        /// <param name="test"></param>
        public static void SetActualValues(this SnifferTest test, TagList tagList)
        {
            const string TagGroupSnifferTest = "SniffTest";
            const string TagGlobalLeakRate = @"TAGGROUP::" + TagGroupSnifferTest + @"::TAG::StreamGlobalLeakRate";

            // Set the global leak rate.
            var leakRate = tagList.Tag(TagGlobalLeakRate);

            if (leakRate != null)
            {
                test.CurrentGlobalLeakRate = Convert.ToDouble(leakRate.Value);
            }

            // Point i reads its rate from FINAL[i+100] and its hold time from STREAM[i+150]; for i
            // = 2 that is FINAL[102] and STREAM[152].
            for (int i = 0, ci = test.Points.Count; i < ci; i++)
            {
                string RateTag = $@"TAGGROUP::{TagGroupSnifferTest}::TAG::DSLeakTest1.FINAL[{i + 100}]";
                string HoldTag = $@"TAGGROUP::{TagGroupSnifferTest}::TAG::DSLeakTest1.STREAM[{i + 150}]";
                const string CurrentRateTag = @"TAGGROUP::" + TagGroupSnifferTest + @"::TAG::DSLeakTest1.STREAM[100]";

                var actualTimeTag = tagList.Tag(HoldTag);
                var actualRateTag = tagList.Tag(RateTag);

                if (actualRateTag != null)
                {
                    // Set current rate if its' the current run
                    if (i == test.CurrentPointIndex)
                    {
                        // CurrentActualRate is read only when point i's own rate tag exists and i
                        // equals CurrentPointIndex as last set, for example by SetCurrentIndex. An
                        // index of -1 matches no point, so no current rate is read.
                        var currentRateTag = tagList.Tag(CurrentRateTag);
                        if (currentRateTag != null)
                        {
                            test.CurrentActualRate = Convert.ToDouble(currentRateTag.Value);
                        }
                    }

                    test.Points[i].ActualRate = Convert.ToDouble(actualRateTag.Value);
                }

                // Rate and time are applied independently, so a point can get a new time while its
                // rate stays unchanged.
                if (actualTimeTag != null)
                {
                    test.Points[i].ActualTime = Convert.ToDouble(actualTimeTag.Value);
                }
            }
        }

        /// <summary>
        /// Sets <see cref="SnifferTest.CurrentPointIndex"/> based on a <see cref="TagList"/> value.
        /// </summary>
        /// <param name="test"></param>
        public static void SetCurrentIndex(this SnifferTest test, TagList tagList)
        {
            const string TagCurrentPointIndex = @"TAGGROUP::SniffTest::TAG::DSLeakTest1.STREAM[99]";

            var tag = tagList.Tag(TagCurrentPointIndex);

            if (tag != null)
            {
                // Subtracting 1 maps a tag value of 3 to Points[2]. A value of 0 gives -1, which
                // SetActualValues matches to no point.
                test.CurrentPointIndex = Convert.ToInt32(tag.Value) - 1;
            }
        }

        /// <summary>
        /// This writes <see cref="SnifferTest"/> into <see cref="TagList"/> values.
        /// </summary>
        /// <param name="test"></param>
        public static void WritePresets(this SnifferTest test, TagList tagList, Func<List<Tag>, int> writeTags)
        {
            // Final order handed to writeTags: the global maximum (when found), the unit tag, each
            // point's time/min/max triple, then the point count. The two front tags land first
            // because they are inserted at index 0.
            var tagsToWrite = new List<Tag>();

            // Each point owns three consecutive preset slots starting at 100: point 0 uses 100 to
            // 102 and point 1 uses 103 to 105.
            for (int i = 0; i < test.Points.Count; i++)
            {
                var timeTag =
                    tagList.TagGroups["SniffTest"].Tags[$@"DSLeakTest1.PRESET[{i * 3 + 100}]"];
                var minTag =
                    tagList.TagGroups["SniffTest"].Tags[$@"DSLeakTest1.PRESET[{i * 3 + 101}]"];
                var maxTag =
                    tagList.TagGroups["SniffTest"].Tags[$@"DSLeakTest1.PRESET[{i * 3 + 102}]"];

                timeTag.Value = test.Points[i].AllowedTime;
                minTag.Value = test.Points[i].MinRate;
                maxTag.Value = test.Points[i].MaxRate;

                tagsToWrite.AddRange(new[] { timeTag, minTag, maxTag });
            }

            var numberTag =
                tagList.TagGroups["SniffTest"].Tags["DSLeakTest1.PRESET[99]"];
            numberTag.Value = test.Points.Count;
            tagsToWrite.Add(numberTag);

            var unitTag =
                tagList.TagGroups["SniffTest"].Tags["DSLeakTest1.PRESET[250]"];
            unitTag.Value = test.UnitType;
            tagsToWrite.Insert(0, unitTag);

            var globalTag =
                tagList.TagGroups["SniffTest"].Tags[@"PresetGlobalLeakRateMax"];
            // Only this tag is null-checked. A null result skips the global leak rate and leaves
            // the rest of the list as built.
            if (globalTag != null)
            {
                globalTag.Value = test.GlobalLeakRate;
                tagsToWrite.Insert(0, globalTag);
            }

            // The writer's int result is discarded.
            writeTags(tagsToWrite);
        }

        /// <summary>
        /// FileMode.Create overwrites an existing file. The root name must match the one in Load so
        /// that saved files read back.
        /// </summary>
        public static void Save(IEnumerable<SnifferTest> tests, string path)
        {
            var serializer = new System.Xml.Serialization.XmlSerializer(typeof(List<SnifferTest>),
                new System.Xml.Serialization.XmlRootAttribute("SnifferTestList"));

            using (var stream = new FileStream(path, FileMode.Create))
            {
                serializer.Serialize(stream, tests.ToList());
            }
        }

        public static List<SnifferTest> Load(string path)
        {
            var serializer = new System.Xml.Serialization.XmlSerializer(typeof(List<SnifferTest>),
                new System.Xml.Serialization.XmlRootAttribute("SnifferTestList"));

            // FileMode.Open throws if the file does not exist.
            using (var stream = new FileStream(path, FileMode.Open))
            {
                return serializer.Deserialize(stream) as List<SnifferTest>;
            }
        }
    }
}
