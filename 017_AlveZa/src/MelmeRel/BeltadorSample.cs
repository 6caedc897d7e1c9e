/*
 * Builds sample definitions from database rows and keeps them in a list searchable by position or
 * name. The constructor copies the sample's own settings from one row. It then turns each selected
 * output mapping name into an OutputMapping, using its definition row in OUTPUTMAPPING, its rows
 * in Mapping and its target from the supplied table collection.
 */
using AlveZa.FenbeTro;
using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Linq;

namespace MelmeRel
{
    [Serializable]
    public class BeltadorSample
    {
        public string Name { get; set; }
        public enum SamplingTypes { AdHoc, PLC, Sequence }
        public SamplingTypes SamplingType { get; set; }
        public string TriggerTag { get; set; }
        public string TriggerValue { get; set; }
        public string IndexingTag { get; set; }
        public string LastValue { get; set; }
        public int SampleIndex { get; set; }
        /// <summary>
        /// Read as milliseconds by SampleTimer; the database constructor always overwrites this
        /// default from the SampleInterval column.
        /// </summary>
        public int SampleInterval = 1000;

        public OutputMappingCollection OutputMappings { get; set; } = new OutputMappingCollection();

        // Database Constructor 
        public BeltadorSample(DataRow dr, DataRow[] drOutputMapping, DataSet dsOutputMappings, TableCollection AllBeltadorTables)
        {
            // Each column is cast directly, so a DBNull or wrongly typed value throws
            // InvalidCastException here.
            Name = (string)dr["Name"];
            TriggerTag = (string)dr["TriggerTag"];
            TriggerValue = (string)dr["TriggerValue"];
            SamplingType = (SamplingTypes)dr["SampleType"];
            SampleInterval  = (int)dr["SampleInterval"];
            IndexingTag = (string)dr["IndexingTag"];
            //First Only one of the Output Mappngs is chosen
            for (int sOP = 0; sOP <= drOutputMapping.Length - 1; sOP++)
            {
                // Because of the break below, only the first OUTPUTMAPPING row with this name is
                // used; a name with no definition row adds nothing, so OutputMappings can end up
                // shorter than drOutputMapping.
                string strOp = (string)drOutputMapping[sOP]["Name"];
                //Now get the values from the Data Set 
                foreach (DataRow drOutputMappingDef in dsOutputMappings.Tables["OUTPUTMAPPING"].Rows)
                {
                    if ((string)drOutputMappingDef["Name"] == strOp)
                    {
                        // Filters the Mapping rows on the definition's integer id; for example, id
                        // 3 gives the filter OUTPUTMAPPING_Id=3.
                        DataRow[] drMapping = dsOutputMappings.Tables["Mapping"].Select("OUTPUTMAPPING_Id=" + ((int)drOutputMappingDef["OUTPUTMAPPING_Id"]).ToString());
                        OutputMappings.Add(new OutputMapping(AllBeltadorTables[(string) drOutputMappingDef["Table"]] , (string)drOutputMappingDef["Name"], drMapping));
                        break;
                    }
                }
            }
        }

    }

    [Serializable]
    public class BeltadorSampleCollection : CollectionBase
    {
        private const string ObjSyncLock = "LOCK";

        public virtual int Add(BeltadorSample value)
        {
            lock (ObjSyncLock)
            {
                return List.Add(value);
            }
        }
        public void Remove(BeltadorSample value)
        {
            // The membership check avoids the ArgumentException that CollectionBase raises when
            // removing an absent item; with no Equals override, this is reference equality.
            if (List.Cast<BeltadorSample>().Contains(value) == true)
            {
                this.List.Remove(value);
            }
        }
        public BeltadorSample this[int index]
        {
            get { return (BeltadorSample)List[index]; }
        }
        public BeltadorSample this[string name]
        {
            get
            {
                // Returns the first sample whose Name matches exactly, or null when none does.
                return List.Cast<BeltadorSample>().FirstOrDefault(thisone => thisone.Name == name);
            }
        }


        public BeltadorSampleCollection()
            : base()
        {

        }
    }
}
