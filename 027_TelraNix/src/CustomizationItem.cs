/*
 * Holds one customization entry as read-only values and converts it to a row of the shared
 * Customization schema. A separate response type pairs a message with a success or fail status.
 */
using System.Data;
using System.IO;

namespace TelraNix
{
    public class CustomizationItem
    {
        public string Name { get; }
        /// <summary>
        /// Protected, so only the item and derived classes can read it; ToDataRow writes it into
        /// the row.
        /// </summary>
        protected bool Enabled { get; }
        public CustomizationType Type { get; }
        public CustomizationLocation Location { get; }
        public string CustomData { get; }
        public string Description { get; }
        public string License { get;}

        public CustomizationItem(string name, bool enabled, CustomizationLocation loc, CustomizationType type, string customData, string desc, string lic)
        {
            Name = name;
            Enabled = enabled;
            Location = loc;
            Type = type;
            CustomData = customData;
            Description = desc;
            License = lic;

        }

        /// <summary>
        /// Builds a fresh DataSet from the schema on each call and returns a detached row that
        /// belongs to no table; callers copy its ItemArray into their own table.
        /// </summary>
        public DataRow ToDataRow()
        {
            DataSet ds = new DataSet();
            ds.ReadXmlSchema(new StringReader(CustomizationHandler.XMLSchemaString));
             DataRow row = ds.Tables["Customization"].NewRow();
            row.SetField("Name", Name);
            row.SetField("Enabled", Enabled);
            row.SetField("Location", Location);
            row.SetField("Type", Type);
            row.SetField("Description", Description);
            row.SetField("CustomData", CustomData);
            row.SetField("License", License);
            return row;
        }
    }

    public class CustomizationCommandResponse
    {
        private string _responseMessage;
        private ResponseStatuses _responseStatus;

        public string ResponseMessage => _responseMessage;

        public ResponseStatuses ResponseStatus => _responseStatus;

        /// <summary>
        /// No member is 0, so a default value of this enum matches neither status.
        /// </summary>
        public enum ResponseStatuses
        {
            Success = 1,
            Fail = 2
        }

        public CustomizationCommandResponse(string responseMessage, ResponseStatuses responseStatus)
        {
            _responseMessage = responseMessage;
            _responseStatus = responseStatus;
        }
    }
}
