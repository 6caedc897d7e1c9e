/*
 * Makes sure the environment settings file in a given configuration folder has a CurrentLanguage
 * entry, defaulting to English. The file is read against an inline schema of ENVIRONMENTITEM rows.
 * A row is added only when none is named CurrentLanguage, and only then is the file rewritten. Any
 * failure, such as a missing file, is swallowed without notice.
 */
using System;
using System.Linq;
using System.IO;
using System.Data;

namespace BradaLio
{
	public static class TranslationInitializer
	{
		public static void Populate_BeltadorEngine(string ConfigurationDataPath)
		{
			DataSet envSchema = new DataSet();
			// The schema fixes the columns: Name, Value, Display and DataType for each item, with
			// Location and both range-validation fields optional.
			envSchema.ReadXmlSchema(new StringReader(@"<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" targetNamespace=""http://tempuri.org/DataEngineEnvironment.xsd"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ENVIRONMENT"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""ENVIRONMENTITEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Value"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""DataType"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Location"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMin"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMax"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
			try
			{
				string path;
				// The path is kept so the same file is written back below.
				envSchema.ReadXml(path = Path.Combine(ConfigurationDataPath, "Environment.xml"));

				// This adds the 'CurrentLanguage' setting if it is not already there.
				if (envSchema.Tables["ENVIRONMENTITEM"].Select("Name = 'CurrentLanguage'").Length == 0)
				{
					DataRow newSetting = envSchema.Tables["ENVIRONMENTITEM"].NewRow();
					newSetting["Name"] = "CurrentLanguage";
					newSetting["Display"] = "Current Interface Language";
					// Names Constants.Languages in assembly-qualified form, where + marks a nested
					// type.
					newSetting["DataType"] = "BradaLio.Constants+Languages, BradaLio, Version=1.0.0.0, Culture=neutral, PublicKeyToken=null";
					// Stored as the enum's integer, so English is saved as "1".
					newSetting["Value"] = ((int)Constants.Languages.EN).ToString();
					newSetting["Location"] = "Language";
					envSchema.Tables["ENVIRONMENTITEM"].Rows.Add(newSetting);

					envSchema.WriteXml(path);
				}
			}
			catch (Exception)
			{

			}
		}

	}
}
