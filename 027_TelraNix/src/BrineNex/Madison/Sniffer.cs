/*
 * Loads station settings and guide definitions from XML files into plain objects. GetSettings,
 * GetModels and GetGuides each open the file read-only, let DataSet.ReadXml infer tables from it,
 * and pick rows by table and column name. Nothing is cached, so every call rereads the file.
 * GetModels and GetGuides find a guide's numeric key through the second I-Guide row with the same
 * name. They then take one row each from ProgramNumber, NumberOfJoints, Gas, GlobalTrigger and
 * Time, plus all LIMIT rows with that key. A missing table, row or column raises an exception to
 * the caller.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using AlveZa;

namespace TelraNix.BrineNex.Madison
{
    /// <summary>
    /// Station options read from a settings file; only GetSettings can create one, since the
    /// constructor is private.
    /// </summary>
    public class SnifferSettings
    {
        public bool DisableZero { get; set; }

        public string StationCode { get; set; }

        public char TerminatingCharacter { get; set; }

        public int InficonBaud { get; set; } = 9600;

        /// <summary>
        /// MoMappings and SkuMappings map each entry of a row's comma-separated Numbers list to
        /// that row's I-guide value; they stay empty when the file has no MO or SKU table.
        /// </summary>
        public Dictionary<string, string> MoMappings = new Dictionary<string, string>();
        public Dictionary<string, string> SkuMappings = new Dictionary<string, string>();

        private SnifferSettings() { }

        public static SnifferSettings GetSettings(string location)
        {

            DataSet config = new DataSet();
            using (FileStream stream = new FileStream(location, FileMode.Open, FileAccess.Read, FileShare.Read))
            {
                config.ReadXml(stream);
            }
            var settings = new SnifferSettings();
            // Each value comes from the first row of its table. A missing table throws
            // NullReferenceException, and null or unparsable text makes Parse throw, so the whole
            // load fails; the 9600 baud initializer is always overwritten.
            settings.DisableZero                = bool.Parse(config.Tables["DisableZeroButtonDuringTest"].Rows[0][0] as string);
            settings.InficonBaud                = int.Parse(config.Tables["Inficon"].Rows[0]["Baud"] as string );
            settings.StationCode                = config.Tables["Station"].Rows[0]["Code"] as string;

            //Add I-Guid Mappings for MO's
            if (config.Tables.Contains("MO"))
            {
                DataRow[] IGuidMO = config.Tables["MO"].Select();
                foreach(var row in IGuidMO)
                {
                    var numbers = (string)row["Numbers"];
                    // Split keeps surrounding spaces, so "10, 11" stores the keys "10" and " 11".
                    // Dictionary.Add throws ArgumentException when a number repeats, whether
                    // within one row or across rows.
                    var splitNumbers = numbers.Split(',');
                    foreach(var number in splitNumbers)
                    {
                        settings.MoMappings.Add(number, row["I-guide"] as string);
                    }
                }
            }

            //Add I-Guid Mappings for SKUs
            if(config.Tables.Contains("SKU"))
            {
                DataRow[] IGuidSKU = config.Tables["SKU"].Select();
                foreach(var row in IGuidSKU)
                {
                    // Same rules as the MO mapping: spaces are kept and repeated numbers throw.
                    var numbers = (string)row["Numbers"];
                    var splitNumbers = numbers.Split(',');
                    foreach(var number in splitNumbers)
                    {
                        settings.SkuMappings.Add(number, row["I-guide"] as string);
                    }
                }
            }

            return settings;
        }
    }

    /// <summary>
    /// Static readers that turn a guide XML file into Model and IGuide objects; both share the same
    /// key lookup but iterate different tables.
    /// </summary>
    public class Sniffer
    {
        public static List<Model> GetModels(string location)
        {
            var retVal = new List<Model>();

            DataSet config = new DataSet();
            using (FileStream stream = new FileStream(location, FileMode.Open, FileAccess.Read, FileShare.Read))
            {
                config.ReadXml(stream);
            }
            // One Model per model row; any lookup that finds no row throws
            // IndexOutOfRangeException and aborts the whole list.
            foreach (DataRow row in config.Tables["model"].Rows)
            {
                //Determining the I-Guide of this model by its model_Id.
                var guideRow = config.Tables["I-Guide"].Select(string.Format("model_Id='{0}'", row["model_Id"]))[0];
                // The key is column 0 of the second I-Guide row with this name, cast to int. A
                // name that appears only once throws, and column 0 must hold an Int32 or the cast
                // throws InvalidCastException.
                var keyRow = config.Tables["I-Guide"].Select(string.Format("name='{0}'", guideRow["name"]))[1];
                var guideId = (int)keyRow[0];

                //Determining objects of I-Guide with ID found
                var ProgramNum = config.Tables["ProgramNumber"].Select(string.Format("[I-Guide_Id]='{0}'", guideId))[0];
                var NumOfJoints = config.Tables["NumberOfJoints"].Select(string.Format("[I-Guide_Id]='{0}'", guideId))[0];
                var GasObject = config.Tables["Gas"].Select(string.Format("[I-Guide_Id]='{0}'", guideId))[0];
                var globalTrigger = config.Tables["GlobalTrigger"].Select(string.Format("[I-Guide_Id]='{0}'", guideId))[0];
                var Time = config.Tables["Time"].Select(string.Format("[I-Guide_Id]='{0}'", guideId))[0];
                // All LIMIT rows for the guide, in the order Select returns them. With
                // NumberOfJoints = 3, rows 0 to 2 give per-joint limits and row 3 the global ones,
                // so at least NumberOfJoints + 1 rows are needed.
                var limits = config.Tables["LIMIT"].Select(string.Format("[I-Guide_Id]='{0}'", guideId));

                //Creation of the object is here, the order of assignment cannot be changed
                var output = new Model
                {
                    Types = (row["types"] as string).Split(','),
                    Guide = new IGuide
                    {
                        Name = guideRow["Name"] as string,
                        ProgramNumber = int.Parse(ProgramNum["value"] as string),
                        NumberOfJoints = int.Parse(NumOfJoints["value"] as string),
                        GasNumber = int.Parse(GasObject["number"] as string),
                        GasA = float.Parse(globalTrigger["GasA"] as string),
                        MeasureTime = float.Parse(Time["MeasureTime"] as string),
                        WaitTime = float.Parse(Time["WaitTime"] as string),
                    }
                };
                // The limit arrays hold 99 entries, so more than 99 joints throws
                // IndexOutOfRangeException.
                for (int i = 0; i < output.Guide.NumberOfJoints; i++)
                {
                    output.Guide.LowLimits[i] = float.Parse(limits[i]["LOW_LIM"] as string);
                    output.Guide.HighLimits[i] = float.Parse(limits[i]["HIGH_LIM"] as string);
                }
                output.Guide.GlobalLow = float.Parse(limits[output.Guide.NumberOfJoints]["LOW_LIM"] as string);
                output.Guide.GlobalHigh = float.Parse(limits[output.Guide.NumberOfJoints]["HIGH_LIM"] as string);
                retVal.Add(output);
            }
            return retVal;
        }

        /// <summary>
        /// Builds a guide for every I-Guide row, not only rows linked to a model. Each row still
        /// needs a second row with its name, and rows sharing a name resolve to the same key, so
        /// they yield guides with equal contents.
        /// </summary>
        public static List<IGuide> GetGuides(string location)
        {
            var output = new List<IGuide>();

            DataSet config = new DataSet();
            using (FileStream stream = new FileStream(location, FileMode.Open, FileAccess.Read, FileShare.Read))
            {
                config.ReadXml(stream);
            }

            DataRow[] iGuides = config.Tables["I-Guide"].Select();

            foreach (DataRow row in iGuides)
            {
                var keyRow = config.Tables["I-Guide"].Select(string.Format("name='{0}'", row["name"]))[1];
                var guideId = (int)keyRow[0];

                //Determining objects of I-Guide with ID found
                var ProgramNum = config.Tables["ProgramNumber"].Select(string.Format("[I-Guide_Id]='{0}'", guideId))[0];
                var NumOfJoints = config.Tables["NumberOfJoints"].Select(string.Format("[I-Guide_Id]='{0}'", guideId))[0];
                var GasObject = config.Tables["Gas"].Select(string.Format("[I-Guide_Id]='{0}'", guideId))[0];
                var globalTrigger = config.Tables["GlobalTrigger"].Select(string.Format("[I-Guide_Id]='{0}'", guideId))[0];
                var Time = config.Tables["Time"].Select(string.Format("[I-Guide_Id]='{0}'", guideId))[0];
                var limits = config.Tables["LIMIT"].Select(string.Format("[I-Guide_Id]='{0}'", guideId));

                //Creation of the object is here, the order of assignment cannot be changed
                var guide = new IGuide
                {
                    Name = row["Name"] as string,
                    ProgramNumber = int.Parse(ProgramNum["value"] as string),
                    NumberOfJoints = int.Parse(NumOfJoints["value"] as string),
                    GasNumber = int.Parse(GasObject["number"] as string),
                    GasA = float.Parse(globalTrigger["GasA"] as string),
                    MeasureTime = float.Parse(Time["MeasureTime"] as string),
                    WaitTime = float.Parse(Time["WaitTime"] as string),
                };
                for (int i = 0; i < guide.NumberOfJoints; i++)
                {
                    guide.LowLimits[i] = float.Parse(limits[i]["LOW_LIM"] as string);
                    guide.HighLimits[i] = float.Parse(limits[i]["HIGH_LIM"] as string);
                }
                guide.GlobalLow = float.Parse(limits[guide.NumberOfJoints]["LOW_LIM"] as string);
                guide.GlobalHigh = float.Parse(limits[guide.NumberOfJoints]["HIGH_LIM"] as string);

                output.Add(guide);
            }

            return output;
        }


    }



    /// <summary>
    /// Pairs the comma-split type strings of a model row with the guide found for it.
    /// </summary>
    public class Model
    {
        public string[] Types { get; set; }
        public IGuide Guide { get; set; }
    }

    /// <summary>
    /// Parameters for one guide. Only the first NumberOfJoints entries of the fixed 99-slot limit
    /// arrays are filled; the rest stay 0.
    /// </summary>
    public class IGuide
    {
        public float[] HighLimits { get; set; } = new float[99];
        public float[] LowLimits { get; set; } = new float[99];
        public string Name { get; set; }
        public int ProgramNumber { get; set; }
        public int NumberOfJoints { get; set; }
        public int GasNumber { get; set; }
        public float GasA { get; set; }
        public float MeasureTime { get; set; }
        public float WaitTime { get; set; }
        public float GlobalLow { get; set; }
        public float GlobalHigh { get; set; }
    }
}
