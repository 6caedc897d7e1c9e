/*
 * Gathers display texts from up to five optional sources (screen and service XML, ID lookup lists,
 * XAML recipe labels and output-view table fields) into one list. Placeholder markers are stripped
 * from each text, it is trimmed, and it is added only if not already present. The empty text is
 * then dropped. A Spanish machine translation is tried for each entry when googleapikey.json
 * exists in the working directory. Finally the list is sorted and written as CSV to resultpath.
 */
using System;
using System.Xml.Linq;
using System.IO;
using System.Linq;
using System.Data;
using System.Text.RegularExpressions;
using System.Collections.Generic;

using CsvHelper;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

using System.Net;

namespace BradaLio
{
	public static class Functions
	{
		/// <summary>
		/// An empty path or a null recipe list skips that source, but resultpath is always opened
		/// for writing at the end, so it must be a usable file path.
		/// </summary>
		public static bool GenerateTranslationCSV(string screenpath = "", string servicepath = "", string idlookuppath = "", string tablepath = "", List<string> recipexamlpaths = null, string resultpath = "")
		{
			bool result = false;

			//collect all data in one set
			List<TranslationDef> translationtable = new List<TranslationDef>();

			//Screens come from here...
			if (!string.IsNullOrEmpty(screenpath))
			{
				using (DataSet Dataset = new DataSet())
				{
					Dataset.ReadXml(screenpath);

					if (Dataset.Tables.Contains("DisplayObject"))
					{
						foreach (DataRow row in Dataset.Tables["DisplayObject"].Rows)
						{
							// Rows whose basetextstring column is missing or DBNull add nothing.
							if (row.Table.Columns.Contains("basetextstring") && row["basetextstring"] != System.DBNull.Value)
							{
								// The lazy pattern removes each %%...%% span on its own, so "Start
								// %%a%% to %%b%%" becomes "Start  to" after Trim, with the inner
								// double space kept.
								TranslationDef def = new TranslationDef(Regex.Replace(row["basetextstring"].ToString(), @"%%.*?%%", "").Trim()); // get rid of everything between %% - %%
								// List.Contains compares through TranslationDef.Equals. Because EN
								// and ES are still empty here, this dedupes on the cleaned text,
								// so a text found in several sources is stored once.
								if (!translationtable.Contains(def)) { translationtable.Add(def); }
							}
						}
					}
				}
			}

			//Services come from here...
			if (!string.IsNullOrEmpty(servicepath))
			{
				using (DataSet Dataset = new DataSet())
				{
					Dataset.ReadXml(servicepath);

					if (Dataset.Tables.Contains("DisplayObject"))
					{
						foreach (DataRow row in Dataset.Tables["DisplayObject"].Rows)
						{
							if (row.Table.Columns.Contains("basetextstring") && row["basetextstring"] != System.DBNull.Value)
							{
								TranslationDef def = new TranslationDef(Regex.Replace(row["basetextstring"].ToString(), @"%%.*?%%", "").Trim()); //double % are wildcards for description replacement
								if (!translationtable.Contains(def)) { translationtable.Add(def); }
							}
						}
					}
				}
			}

			//ID Lookups come from here...
			if (!string.IsNullOrEmpty(idlookuppath))
			{
				using (DataSet Dataset = new DataSet())
				{
					Dataset.ReadXml(idlookuppath);

					if (Dataset.Tables.Contains("LOOKUPLIST"))
					{
						foreach (DataRow lookuprow in Dataset.Tables["LOOKUPLIST"].Rows)
						{
							// ReadXml links each inferred ITEM row to its parent LOOKUPLIST
							// through a LOOKUPLIST_Id column, which the Select filter below
							// matches.
							object lookupID = lookuprow["LOOKUPLIST_Id"];
							foreach (DataRow itemrow in Dataset.Tables["ITEM"].Select(string.Format("LOOKUPLIST_Id = {0}", lookupID)))
							{
								// This pattern also strips numeric placeholders %N and %N.N, so
								// "Step %1 of %2.1" becomes "Step  of".
								TranslationDef def = new TranslationDef(Regex.Replace(itemrow["display"].ToString(), @"(%(\d\.\d|\d)|%%.*?%%)", "").Trim()); //double % are wildcards for description replacement
								if (!translationtable.Contains(def)) { translationtable.Add(def); }
							}
						}
					}
				}
			}

			//Recipes come from here...
			if (recipexamlpaths != null)
			{
				foreach (string recipepath in recipexamlpaths)
				{
					XDocument recipedoc = XDocument.Load(new StreamReader(Path.GetFullPath(recipepath)));
					XNamespace xamlns = "http://schemas.microsoft.com/winfx/2006/xaml/presentation";

					foreach (XElement labelcontrol in recipedoc.Descendants(xamlns + "Label"))
					{
						try
						{
							// A Label with no Content attribute makes Attribute return null. The
							// resulting exception is caught, so only that label is skipped.
							TranslationDef def = new TranslationDef(Regex.Replace(labelcontrol.Attribute("Content").Value, @"(%(\d\.\d|\d)|%%.*?%%)", "").Trim());
							if (!translationtable.Contains(def)) { translationtable.Add(def); }
						}
						catch (Exception)
						{

						}
					}
				}
			}

			//Tables come from here...
			if (!string.IsNullOrEmpty(tablepath))
			{
				using (DataSet Dataset = new DataSet())
				{
					Dataset.ReadXml(tablepath);

					if (Dataset.Tables.Contains("Table"))
					{
						// Only tables flagged ShownInOutputView contribute, and their Field rows
						// are matched through the Table_Id column.
						foreach (DataRow tablerow in Dataset.Tables["Table"].Select("ShownInOutputView = true"))
						{
							object tableID = tablerow["Table_Id"];
							foreach (DataRow fieldrow in Dataset.Tables["Field"].Select(string.Format("Table_Id = {0}", tableID)))
							{
								TranslationDef def = new TranslationDef(Regex.Replace(fieldrow["Display"].ToString(), @"(%(\d\.\d|\d)|%%.*?%%)", "").Trim());
								if (!translationtable.Contains(def)) { translationtable.Add(def); }
							}
						}
					}
				}
			}
			// Stripping can leave empty texts. Since entries are deduplicated, at most one such
			// entry exists, and Remove finds it by the same Equals comparison.
			translationtable.Remove(new TranslationDef(""));

			//Attempt Google Translation Here
			if (File.Exists("googleapikey.json"))
			{
				// The try wraps the whole loop, so the first failed request or unexpected response
				// stops translation. Entries already handled keep their ES text, and later ones
				// keep an empty ES.
				try
				{
					foreach (TranslationDef tran in translationtable)
					{
						HttpWebRequest request = (HttpWebRequest)WebRequest.Create("https://translation.googleapis.com/language/translate/v2?key=" + "<api key here>");
						request.Method = "POST";
						request.ContentType = "application/json; charset=utf-8";

						JObject requestBody = JObject.FromObject(new { source = "en", target = "es", format = "text", q = tran.Original });

						using (StreamWriter sw = new StreamWriter(request.GetRequestStream()))
						{
							sw.Write(requestBody.ToString());
							sw.Flush();
							sw.Close();
						}

						var response = (HttpWebResponse)request.GetResponse();

						using (StreamReader reader = new StreamReader(response.GetResponseStream()))
						{
							JObject outer = JObject.Parse(reader.ReadToEnd());
							// Reads data.translations[0].translatedText, the single result for the
							// one q value sent.
							tran.ES = outer["data"]["translations"][0]["translatedText"].ToString();
						}
					}
				}
				catch (Exception)
				{

				}
				
			}

			//sort values
			translationtable.Sort();

			//write to file the CSV finally
			if (!string.IsNullOrEmpty(Path.GetDirectoryName(resultpath)) && !Directory.Exists(Path.GetDirectoryName(resultpath)))
			{
				Directory.CreateDirectory(Path.GetDirectoryName(resultpath));
			}

			using (StreamWriter writer = new StreamWriter(resultpath))
			{
				using (CsvWriter csv = new CsvWriter(writer))
				{
					// Writes one row per entry, built from the public properties Original, EN and
					// ES.
					csv.WriteRecords(translationtable);
				}
			}

			return result;
		}
		
		public static bool GenerateTranslationFiles(string translationsourcepath)
		{
			bool result = true;

			
			return result;
		}
	}
}
