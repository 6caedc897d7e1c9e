using System;
using System.Data;


namespace LanvoVo
{
    /// <summary>
    /// This class represents a leak prompt that is displayed to the user when a leak is detected.
    /// </summary>
    [System.Serializable()]
    public class LeakPrompt
	{

     
        /// <summary>
        /// The name, circuit, trigger tag, and other properties are initialized from the data source.
        /// The LastTriggerValue, which stores the last trigger state, starts as "-999-999-999".
        /// </summary>
        /// <param name="dr">A DataRow holding the prompt definition.</param>
        public LeakPrompt(DataRow dr)
        {
            // Every column is read with ToString, so a DBNull value becomes an empty string rather
            // than throwing, and a missing column throws ArgumentException.
            name = dr["PROMPTNAME"].ToString();
            circuit = dr["CIRCUIT"].ToString();
            triggertag = dr["TRIGGERTAG"].ToString();
            triggervalue = dr["TRIGGERVALUE"].ToString();
            responsetag = dr["RESPONSETAG"].ToString();
            responsevalue = dr["RESPONSEVALUE"].ToString();
            locationlookuplist = dr["LOCATION_LOOKUPLIST"].ToString();
            descriptionlookuplist = dr["DESCRIPTION_LOOKUPLIST"].ToString();
            Base64Image = dr["BASE64IMAGE"].ToString();
        }

        private string name;
        private string circuit;
        private string triggertag;
        private string triggervalue;
        private string responsetag;
        private string responsevalue;
        private string locationlookuplist;
        private string descriptionlookuplist;
        private string Base64Image;
        /// <summary>
        /// CircuitID is not read from the row and stays null until a caller assigns it.
        /// </summary>
        private string circuitID;
        /// <summary>
        /// The sentinel differs from any trigger value a tag is likely to report, so the first
        /// reading always counts as a change when compared against this value.
        /// </summary>
        private string lasttriggervalue = "-999-999-999";


        public string CircuitID { get => circuitID; set => circuitID = value; }
        public string LastTriggerValue { get => lasttriggervalue; set => lasttriggervalue = value; }

        public string Name { get => name; set => name = value; }
        public string Circuit { get => circuit; set => circuit = value; }
        public string TriggerTag { get => triggertag; set => triggertag = value; }
        public string TriggerValue { get => triggervalue; set => triggervalue = value; }
        public string ResponseTag { get => responsetag; set => responsetag = value; }
        public string ResponseValue { get => responsevalue; set => responsevalue = value; }
        public string LocationLookupList { get => locationlookuplist; set => locationlookuplist = value; }
        public string DescriptionLookupList { get => descriptionlookuplist; set => descriptionlookuplist = value; }
        /// <summary>
        /// Image exposes the BASE64IMAGE column text unchanged; no decoding happens here.
        /// </summary>
        public string Image { get => Base64Image; set => Base64Image = value; }
    }
}
