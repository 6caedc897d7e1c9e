/*
 * Decides, for each cached fixture in a local cache file, whether the engine at the data path
 * still holds that fixture's wire values, and pushes the cached values back when it does not.
 * ValidateCache loads the cache and the fixture definitions into wire, pin and fixture
 * dictionaries that it passes to every helper. For each cached row, ValidateCachedFixture runs
 * first, and SetFixtureSetBlock runs only when that check fails. After the loop, whatever each
 * fixture's outcome, ValidateIDLookupList rebuilds the lookup list of fixture names and uploads it
 * as a file. Every engine call uses only the host and port of the data path.
 */
using AlveZa;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using System.Windows.Forms;
namespace TelraNix.GalneLia
{
    public static class SolleRixApplyCache
    {
		/// <summary>
		/// Returns true when there is nothing to apply, or when every rewrite attempted for a
		/// mismatched fixture succeeded; a failed check alone does not make it false. Exceptions
		/// from parsing or from ValidateCachedFixture are not caught here and leave this method.
		/// </summary>
		public static bool ValidateCache(string host, string port, string datapath)
        {
			bool successfullyApplied = true;

			using (DataSet dsFixtureCache = Files.ReadDataSet("Fixture_Cached.xml", "", datapath))
			{
				// Short-circuiting keeps this null-safe: if the CachedFixture table is missing,
				// the left side is already true and the row count is never read. A wrong dataset
				// name, a missing table or zero rows all lead to the early true return.
				if (!(dsFixtureCache.DataSetName.Equals("Fixtures_Cached") && dsFixtureCache.Tables.Contains("CachedFixture")) 
					|| dsFixtureCache.Tables["CachedFixture"].Rows.Count == 0)
				{
					Log.GetInstance().AddLogItem("SolleRix - No Cache To Apply.", LogItem.BeltadorEvents.LOG_APP_INFO, LogLevel.LOG_APP_INFO);
					return successfullyApplied;
				}

				using (DataSet dsFixture = Files.ReadDataSet("Fixtures.xml", GalneLiaForm.fixtureSchema, datapath))
				{
					Dictionary<int, FixtureWire> Wires = new Dictionary<int, FixtureWire>();
					Dictionary<int, FixturePin> Pins = new Dictionary<int, FixturePin>();
					Dictionary<int, Fixture> Fixtures = new Dictionary<int, Fixture>();


					foreach (DataRow dr in dsFixture.Tables["Wires"].Rows)
					{
						// The direct casts rely on the fixture schema typing these columns; a
						// DBNull or a differently typed value throws InvalidCastException.
						FixtureWire wire = new FixtureWire((int)dr["WireNumber"], (string)dr["WireName"], (string)dr["WriteTag"], (string)dr["ReadTag"]);
						Wires.Add(wire.WireNumber, wire);
					}

					// Pin -1 is added before the file's pins, so a pin numbered -1 in the file
					// would make Add throw on the duplicate key.
					Pins.Add(-1, new FixturePin(-1, "Not Used"));
					foreach (DataRow dr in dsFixture.Tables["Pins"].Rows)
					{
						FixturePin pin = new FixturePin((int)dr["PinNumber"], (string)dr["PinName"]);
						Pins.Add(pin.PinNumber, pin);
					}

					foreach (DataRow dr in dsFixture.Tables["Fixtures"].Rows)
					{
						Fixture fixture = new Fixture((int)dr["FixtureNumber"], AlveZa.Global.Functions.UnescapeXMLString((string)dr["FixtureName"]));
						Fixtures.Add(fixture.FixtureNumber, fixture);
					}

					foreach (DataRow dr in dsFixtureCache.Tables["CachedFixture"].Rows)
					{
						// Cache columns hold strings, so the number is parsed; a cached number
						// missing from Fixtures throws KeyNotFoundException out of ValidateCache.
						bool fixtureValidated = ValidateCachedFixture(datapath, dsFixture, Wires, Pins, Fixtures, Fixtures[int.Parse((string)dr["FixtureNumber"])], dr);
						if (!fixtureValidated)
						{
							var invalidFixture = Fixtures[int.Parse((string)dr["FixtureNumber"])];
							Log.GetInstance().AddLogItem(string.Format("SolleRix - Invalid Fixture Found, Setting to Cached for Fixture '#{0} - {1}'", invalidFixture.FixtureNumber, invalidFixture.FixtureName), LogItem.BeltadorEvents.LOG_APP_INFO, LogLevel.LOG_APP_INFO);
							// A failed rewrite marks the whole result false, but the loop goes on
							// with the remaining cached fixtures.
							bool fixtureSetSuccessfully = SetFixtureSetBlock(datapath, dsFixture, Wires, Pins, Fixtures, Fixtures[int.Parse((string)dr["FixtureNumber"])], dr);
							if (!fixtureSetSuccessfully)
							{
								Log.GetInstance().AddLogItem(string.Format("SolleRix - Failed Setting to Cached Fixture '#{0} - {1}'", invalidFixture.FixtureNumber, invalidFixture.FixtureName), LogItem.BeltadorEvents.LOG_APP_ERROR, LogLevel.LOG_APP_INFO);
								successfullyApplied = false;
							}
						}
					}

					//Creating IdLookup
					using (DataSet dsIdLookups = Files.ReadDataSet(Files.IDLOOKUPS, Files.GetSchema(Files.IDLOOKUPS), datapath))
					{
						// Its boolean result is not used, so lookup list failures show only in the
						// log and do not change the return value.
						ValidateIDLookupList(datapath, dsIdLookups ,dsFixture, Wires, Pins, Fixtures);
					}
				}
			}
			Log.GetInstance().AddLogItem("SolleRix - Cache Validated", LogItem.BeltadorEvents.LOG_APP_INFO, LogLevel.LOG_APP_INFO);
			return successfullyApplied;
		}

        /// <summary>
        /// Makes two engine requests in order. The first writes every cached wire value to that
        /// wire's write tag, and the second writes the fixture number to the set-block tag. The
        /// second runs only if the first succeeded. Either step returns false on a non-HTTP path, a
        /// status other than "1", or any exception.
        /// </summary>
        private static bool SetFixtureSetBlock(string DataPath, DataSet dsFixture, Dictionary<int, FixtureWire> Wires, Dictionary<int, FixturePin> Pins, Dictionary<int, Fixture> Fixtures, Fixture requestedFixture, DataRow drCache)
        {
            bool fixtureChanged = true;

            try
            {
				DataSet dsResponse = new DataSet();

				if (!DataPath.ToUpper().StartsWith("HTTP"))
				{
					Log.GetInstance().AddLogItem("SolleRix - Bad Datapath", LogItem.BeltadorEvents.LOG_APP_ERROR, LogLevel.LOG_APP_INFO);
					return false;
				}

				Uri uri = new Uri(DataPath);

				StringBuilder sb = new StringBuilder($"http://{uri.Host}:{uri.Port}/WRITE?WRITESTYLE=KEYPAIR");
				foreach (DataColumn dc in drCache.Table.Columns)
				{
					if(dc.ColumnName.Equals("FixtureNumber"))
                    {
						continue;
                    }

					// Columns are matched to wires by exact name. With wires W1 (write tag A) and
					// W2 (write tag B), a row of FixtureNumber=3, W1=5, W2=0 appends "&A=5&B=0". A
					// column with zero or several matching wires is left out of the request.
					var matchingWire = Wires.Values.Cast<FixtureWire>().Where(wire => wire.WireName.Equals(dc.ColumnName)).ToList();
					if (matchingWire.Count == 1)
                    { 
						sb.Append("&");
						sb.Append(matchingWire[0].WriteTag);
						sb.Append("=");
						sb.Append(drCache[dc.ColumnName]);
					}
                    else
                    { 
					//Error, maybe xml or database is corrupt
					}
				}

				dsResponse.ReadBeltadorEngineXML( sb.ToString());
				// Equals on the boxed value is true only when the column holds the string "1".
				if (dsResponse.Tables["Response"].Rows[0]["ResponseStatus"].Equals("1"))
				{
				}
				else
				{
					Log.GetInstance().AddLogItem("SolleRix - Bad Tag Read", LogItem.BeltadorEvents.LOG_APP_ERROR, LogLevel.LOG_APP_INFO);
					return false;
				}

			}
			catch (Exception e)
			{
				Log.GetInstance().AddLogItem("SolleRix - Unknown Error", LogItem.BeltadorEvents.LOG_APP_ERROR, e.Message, e.StackTrace, LogLevel.LOG_APP_INFO);
				return false;
			}

            try
            {
                DataSet dsResponse = new DataSet();

                if (!DataPath.ToUpper().StartsWith("HTTP"))
                {
                    Log.GetInstance().AddLogItem("SolleRix - Bad Datapath", LogItem.BeltadorEvents.LOG_APP_ERROR, LogLevel.LOG_APP_INFO);
                    return false;
                }

                Uri uri = new Uri(DataPath);

                // The tag name comes from the first General row; if that table or row is missing,
                // the exception is caught below and the method returns false.
                string tag = (string)dsFixture.Tables["General"].Rows[0]["SetFixtureSetBlockTag"];
                string getRequest = $"http://{uri.Host}:{uri.Port}/WRITE?WRITESTYLE=KEYPAIR&{tag}={requestedFixture.FixtureNumber}";

                dsResponse.ReadBeltadorEngineXML(getRequest);
                if (dsResponse.Tables["Response"].Rows[0]["ResponseStatus"].Equals("1"))
                {
                }
                else
                {
                    Log.GetInstance().AddLogItem("SolleRix - Bad Write", LogItem.BeltadorEvents.LOG_APP_ERROR, LogLevel.LOG_APP_INFO);
                    return false;
                }

            }
            catch (Exception e)
            {
                Log.GetInstance().AddLogItem("SolleRix - Unknown Error", LogItem.BeltadorEvents.LOG_APP_ERROR, e.Message, e.StackTrace, LogLevel.LOG_APP_INFO);
                return false;
            }


            return fixtureChanged;
        }


		/// <summary>
		/// Writes the fixture number to the result-block tag, waits, then reads the whole tag list
		/// and compares each cached wire value with that wire's read tag. It returns false on the
		/// first mismatch or on a failed request. Exceptions are not caught here.
		/// </summary>
		private static bool ValidateCachedFixture(string DataPath, DataSet dsFixture, Dictionary<int, FixtureWire> Wires, Dictionary<int, FixturePin> Pins, Dictionary<int, Fixture> Fixtures, Fixture requestedFixture, DataRow drCache)
		{
			bool cachedFixtureValid = true;

			DataSet dsResponse = new DataSet();

			if (!DataPath.ToUpper().StartsWith("HTTP"))
			{
				Log.GetInstance().AddLogItem("SolleRix - Bad Datapath", LogItem.BeltadorEvents.LOG_APP_ERROR, LogLevel.LOG_APP_INFO);
				return false;
			}

			Uri uri = new Uri(DataPath);

			string tag = (string)dsFixture.Tables["General"].Rows[0]["FixtureResultBlockTag"];
			string getRequest = $"http://{uri.Host}:{uri.Port}/WRITE?WRITESTYLE=KEYPAIR&{tag}"+ "="+ requestedFixture.FixtureNumber;
			dsResponse.ReadBeltadorEngineXML(getRequest);
			if (dsResponse.Tables["Response"].Rows[0]["ResponseStatus"].Equals("1"))
			{
			}
			else
			{
				Log.GetInstance().AddLogItem("SolleRix - Bad Read", LogItem.BeltadorEvents.LOG_APP_ERROR, LogLevel.LOG_APP_INFO);
				return false;
			}

			DataSet dsTag = new DataSet();

			// The fixed 2500 ms pause blocks the calling thread between the write and the read, so
			// each cached fixture costs at least that long.
			System.Threading.Thread.Sleep(2500);

            getRequest = $"http://{uri.Host}:{uri.Port}/READ?TAGSCOPE=TAGLIST";
			dsTag.ReadBeltadorEngineXML(getRequest);
			// Here the status is converted numerically, and the object class must name the tag
			// list type exactly before the payload is deserialized and cast.
			if (Convert.ToInt32(dsTag.Tables["Response"].Rows[0]["ResponseStatus"]) == 1 && dsTag.Tables["Response"].Rows[0]["ObjectClass"].Equals("AlveZa.Components.Tags.TagList"))
			{
			}
			else
			{
				Log.GetInstance().AddLogItem("SolleRix - Bad Read", LogItem.BeltadorEvents.LOG_APP_ERROR, LogLevel.LOG_APP_INFO);
				return false;
			}

			var tagList = (AlveZa.Components.Tags.TagList)AlveZa.Global.Functions.DeserializeFromBase64((string)dsTag.Tables["Response"].Rows[0]["ObjectData"]);

			foreach (DataColumn dc in drCache.Table.Columns)
			{
				if (dc.ColumnName.Equals("FixtureNumber"))
				{
					continue;
				}

				var matchingWire = Wires.Values.Cast<FixtureWire>().Where(wire => wire.WireName.Equals(dc.ColumnName)).ToList();
				if (matchingWire.Count == 1)
				{
					// For example, a cached "5" against a tag value of 5 passes, and 6 ends the
					// loop as a mismatch. If Value is not an int, int.Equals(object) gives false.
					// A non-numeric cached string throws FormatException.
					if (!int.Parse((string)drCache[dc.ColumnName]).Equals(tagList.Tag(matchingWire[0].ReadTag).Value))
					{
						cachedFixtureValid = false;
						break;
					}
				}
				else
				{
					//Error, maybe xml or database is corrupt
				}
			}

			return cachedFixtureValid;
		}

		/// <summary>
		/// Finds the LOOKUPLIST row whose description equals General.IdLookupList. If there is
		/// exactly one, its ITEM rows are cleared; if there is none, the row is created; if there
		/// are several, the method logs and returns false. It then adds an N/A item and one item
		/// per fixture. When the path is HTTP, it uploads the whole dataset.
		/// </summary>
		private static bool ValidateIDLookupList(string DataPath, DataSet dsIdLookups, DataSet dsFixture, Dictionary<int, FixtureWire> Wires, Dictionary<int, FixturePin> Pins, Dictionary<int, Fixture> Fixtures)
		{
			bool IDLookupWritten = true;

			// Single quotes are doubled for the Select filter syntax, so a description A'B becomes
			// 'A''B'.
			DataRow[] lookupListQueryResult = dsIdLookups.Tables["LOOKUPLIST"].Select($"description = '{Convert.ToString(dsFixture.Tables["General"].Rows[0]["IdLookupList"]).Replace("'", "''")}'");
			int lookupKey;

			if(lookupListQueryResult.Length == 1)
            {
				lookupKey = (int)lookupListQueryResult[0]["LOOKUPLIST_Id"];
				var dtTable = dsIdLookups.Tables["ITEM"];
				var drRows = dtTable.Select($"LOOKUPLIST_Id = {lookupKey}");
				// Removing rows inside this loop is allowed because Select returned a separate
				// array, not the table's row collection.
				foreach(DataRow row in drRows)
                {
					dtTable.Rows.Remove(row);
                }
			}
            else if (lookupListQueryResult.Length == 0)
            {
				var drLookup = dsIdLookups.Tables["LOOKUPLIST"].NewRow();
				drLookup.SetField("description", dsFixture.Tables["General"].Rows[0]["IdLookupList"]);
				dsIdLookups.Tables["LOOKUPLIST"].Rows.Add(drLookup);
				// No id is set above, so LOOKUPLIST_Id must be filled in by the table itself for
				// this cast to work.
				lookupKey = (int)drLookup["LOOKUPLIST_Id"];
			}
            else
            {
				Log.GetInstance().AddLogItem("SolleRix - Multiple Fixture IDLookups Found", LogItem.BeltadorEvents.LOG_APP_ERROR, LogLevel.LOG_APP_INFO);
				return false;
			}


			//Add Bad ID Lookup 
			DataRow drIDLookupBad = dsIdLookups.Tables["ITEM"].NewRow();
			// The N/A item with value "0" is added before any fixture item for this list.
			drIDLookupBad.SetField<string>("value", "0");
			drIDLookupBad.SetField<string>("display", "N/A");
			drIDLookupBad.SetField<string>("spanish", "* N/A");
			drIDLookupBad.SetField<string>("forecolor", "-16777216");
			drIDLookupBad.SetField<string>("backcolor", "-986896");
			drIDLookupBad.SetField<int>("LOOKUPLIST_Id", lookupKey);

			dsIdLookups.Tables["ITEM"].Rows.Add(drIDLookupBad);

			foreach (Fixture fix in Fixtures.Values)
			{
				// Each fixture is also appended to the in-memory Fixtures table, with its name
				// escaped again, which reverses the unescape applied when the dictionary was
				// built.
				DataRow drFixture = dsFixture.Tables["Fixtures"].NewRow();
				drFixture.SetField<int>("FixtureNumber", fix.FixtureNumber);
				drFixture.SetField<string>("FixtureName", AlveZa.Global.Functions.EscapeXMLString(fix.FixtureName));

				dsFixture.Tables["Fixtures"].Rows.Add(drFixture);

				DataRow drIDLookup = dsIdLookups.Tables["ITEM"].NewRow();

				drIDLookup.SetField<int>("value", fix.FixtureNumber);
				drIDLookup.SetField<string>("display", AlveZa.Global.Functions.UnescapeXMLString(fix.FixtureName));
				// The spanish text is the display text prefixed with "* ", matching the "* N/A"
				// placeholder.
				drIDLookup.SetField<string>("spanish", "* " + AlveZa.Global.Functions.UnescapeXMLString(fix.FixtureName));
				drIDLookup.SetField<string>("forecolor", "-16777216");
				drIDLookup.SetField<string>("backcolor", "-986896");
				drIDLookup.SetField<int>("LOOKUPLIST_Id", lookupKey);

				dsIdLookups.Tables["ITEM"].Rows.Add(drIDLookup);
			}

			//Write ID Lookup List
			if (DataPath.ToUpper().StartsWith("HTTP"))
			{
				Uri uri = new Uri(DataPath);

				string tmpFileName;
				// Close is called inside the using block so the file is released before the
				// reflected object opens it by path; the later Dispose has no further effect.
				using (FileStream stream = new FileStream(tmpFileName = Path.GetTempFileName(), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None, 0x1000, FileOptions.RandomAccess))
				{
					dsIdLookups.WriteXml(stream);
					stream.Close();

					try
					{
						// Picks the first loaded assembly whose name has the prefix, then the
						// first type in it whose name has the type prefix. If either is absent,
						// FirstOrDefault yields null, and the NullReferenceException is caught
						// below. The instance is built from the temp file path and gets the lookup
						// file's name.
						var type = Type.GetType(AppDomain.CurrentDomain.GetAssemblies()
								.FirstOrDefault(assembly => assembly.FullName.StartsWith("BeltadorCommunications"))
								.DefinedTypes.FirstOrDefault(definedType => definedType.Name.StartsWith("BeltaDorFile")).AssemblyQualifiedName);
						var file = Activator.CreateInstance(type, tmpFileName);
						type.InvokeMember("Name", BindingFlags.SetProperty | BindingFlags.Public | BindingFlags.Instance, Type.DefaultBinder, file, new object[] { Files.IDLOOKUPS });

						string getRequest = $"GET /PutFile?File=" + AlveZa.Global.Functions.SerializeToBase64(file);

						DataSet ds = new DataSet();
						// The inline schema types ResponseStatus as xs:int, which is why the
						// status check below can cast directly to int.
						ds.ReadXmlSchema(new StringReader(@"<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
						// This overload takes host and port separately and sends a raw request
						// line rather than a URL.
						ds.ReadBeltadorEngineXML(uri.Host, uri.Port, getRequest);
						if ((int)ds.Tables["Response"].Rows[0]["ResponseStatus"] == 1)
						{
						}
						else
						{
							Log.GetInstance().AddLogItem("SolleRix - Bad Read", LogItem.BeltadorEvents.LOG_APP_ERROR, LogLevel.LOG_APP_INFO);
							return false;
						}

					}
					catch (Exception e)
					{
						Log.GetInstance().AddLogItem("SolleRix - Unknown Error", LogItem.BeltadorEvents.LOG_APP_ERROR, e.Message, e.StackTrace, LogLevel.LOG_APP_INFO);
						return false;
					}
					File.Delete(tmpFileName);
				}
			}

			// IDLookupWritten never changes, so the method returns true unless an earlier branch
			// returned false.
			return IDLookupWritten;
		}
	}
}
