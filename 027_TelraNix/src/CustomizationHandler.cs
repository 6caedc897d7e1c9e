/*
 * Answers whether named customizations are enabled and returns their settings, read from an XML
 * file or an HTTP URL held in FilePath. A single shared instance holds one DataSet shaped by the
 * embedded schema. IsEnabled and GetCustomization each take a lock, reload the whole source
 * through RefreshData, then select rows by upper-cased name. FilePath must be set before the first
 * lookup. A local file that does not exist is created with one empty default row.
 */
using AlveZa;
using Microsoft.VisualBasic;
using System;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;

namespace TelraNix
{
    public class CustomizationHandler
    {
        /// <summary>
        /// Schema for the Customization table; CustomizationItem.ToDataRow reads it too, so column
        /// changes affect both.
        /// </summary>
        internal const string XMLSchemaString = "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"Beltador_Customization\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Customization\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"Name\" type=\"xs:string\" />              <xs:element name=\"Enabled\" type=\"xs:boolean\" />              <xs:element name=\"Location\" type=\"xs:int\" />              <xs:element name=\"Type\" type=\"xs:int\" />              <xs:element name=\"Description\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"CustomData\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"License\" default=\"_\" type=\"xs:string\" nillable=\"false\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>";

        private static CustomizationHandler _instance;
        private DataSet CustomizationDataSet { get; set; }
        public string FilePath { get; set; }
        public static CustomizationHandler GetInstance()
        {
            // Created on the first call and kept for the lifetime of the process.
            return _instance == null ? _instance = new CustomizationHandler() : _instance;
        }

        /// <summary>
        /// Every failure, including an unset FilePath or an unreadable source, is only logged.
        /// Callers then go on with an emptied or partly read table, or with a null DataSet if none
        /// was ever created.
        /// </summary>
        private void RefreshData()
        {

            try
            {
                if (string.IsNullOrEmpty(FilePath))
                {
                    throw new Exception("CustomizationHandler Requires a File Path to be Set.");
                }

                // A case-insensitive prefix test, so both http and https addresses take this
                // branch and are read by ReadXml directly; nothing is written back.
                if (FilePath.StartsWith("HTTP", StringComparison.CurrentCultureIgnoreCase))
                {
                    if (CustomizationDataSet == null)
                    {
                        CustomizationDataSet = new DataSet();
                        CustomizationDataSet.ReadXmlSchema(new StringReader(XMLSchemaString));
                    }
                    // Clear empties the rows but keeps the schema, so a reload replaces the rows
                    // rather than appending to them.
                    CustomizationDataSet.Clear();
                    CustomizationDataSet.ReadXml(FilePath);
                }
                else
                {
                    if (!File.Exists(FilePath))
                    {
                        CustomizationDataSet = new DataSet();
                        CustomizationDataSet.ReadXmlSchema(new StringReader(XMLSchemaString));
                        // The new file holds one row with an empty name and None values, and is
                        // given an old modification time.
                        DataRow row = new CustomizationItem("", false, CustomizationLocation.None, CustomizationType.None, "","","").ToDataRow();
                        CustomizationDataSet.Tables["Customization"].Rows.Add(row.ItemArray);
                        CustomizationDataSet.WriteXml(FilePath);
                        File.SetLastWriteTime(FilePath, new DateTime(2000, 1, 1));
                    }

                    if (CustomizationDataSet == null)
                    {
                        CustomizationDataSet = new DataSet();
                        CustomizationDataSet.ReadXmlSchema(new StringReader(XMLSchemaString));
                    }
                    CustomizationDataSet.Clear();
                    CustomizationDataSet.ReadXml(FilePath);

                    if (!CustomizationDataSet.Tables.Contains("Customization"))
                    {
                        //Add Default Rows to the table
                        DataRow row = new CustomizationItem("", false, CustomizationLocation.None, CustomizationType.None, "", "", "").ToDataRow();
                        CustomizationDataSet.Tables["Customization"].Rows.Add(row.ItemArray);
                    }
                }
            }
            catch (Exception exc)
            {
                Log.GetInstance().AddLogItem("Error in Customization Refresh Data.", LogItem.BeltadorEvents.XXX_UNSPECIFIED_XXX, exc.Message, exc.StackTrace, LogLevel.CriticalError);
            }
        }

        public bool IsEnabled(string name)
        {
            lock (RefreshDataLock)
            {
                RefreshData();
                try
                {
                    // Only the lookup name is upper-cased, so stored names must be upper case to
                    // match. Single quotes are doubled to keep the filter literal intact, and a
                    // null name throws inside the try and yields false.
                    var rows = CustomizationDataSet.Tables["Customization"].Select("Name = '" + name.ToUpper().Replace("'", "''") + "'");
                    // An unknown name gives false; when names are duplicated, the first row
                    // decides.
                    return rows.Length == 0 ? false : rows.Length == 0 ? false : (bool)rows[0]["Enabled"];
                }
                catch (Exception exc)
                {
                    Log.GetInstance().AddLogItem("Error in Customization 'IsEnabled' for '" + name + "'. Setting to False.", LogItem.BeltadorEvents.XXX_UNSPECIFIED_XXX, exc.Message, exc.StackTrace, LogLevel.CriticalError);
                    return false;
                }
            }
        }

        public CustomizationItem GetCustomization(string name)
        {
            lock (RefreshDataLock)
            {
                RefreshData();
                // There is no catch here, so a null DataSet after a failed first load throws
                // NullReferenceException to the caller.
                var rows = CustomizationDataSet.Tables["Customization"].Select("Name = '" + name.ToUpper().Replace("'", "''") + "'");
                if (rows.Length == 0) return null;
                // Only License tolerates DBNull; a null Description or CustomData makes the string
                // cast throw InvalidCastException.
                var lic = rows[0]["License"] is DBNull ? "" : (string)rows[0]["License"];
                return new CustomizationItem((string)rows[0]["Name"], (bool)rows[0]["Enabled"]
                    , (CustomizationLocation)rows[0]["Location"], (CustomizationType)rows[0]["Type"]  
                    , (string)rows[0]["CustomData"], (string)rows[0]["Description"], lic);
            }
        }
        /// <summary>
        /// Per-instance lock that serialises each reload and read, since RefreshData clears and
        /// refills the shared DataSet.
        /// </summary>
        private readonly object RefreshDataLock = new object();
    }
}
