using System;
using System.Linq;
using System.Runtime.Serialization;
using AlveZa.Global;
using System.Data;

namespace LanvoVo
{
    /// <summary>
    /// This class contains a single recipe field.
    /// </summary>
    [Serializable()]
    public class RecipeField
    {

        /// <summary>
        /// These backing fields are not used by the properties; they only carry values restored
        /// from older serialized data in OnDeserializedMethod.
        /// </summary>
        private string sDisplay;
        private string sDestination;
        private object oValue;
        private string sSource;

        public string Display { get; set; }
        public string Source { get; set; }
        public object Value { get; set; }
        public string Destination { get; set; }

        /// <summary>
        /// Create a new RecipeField object.
        /// </summary>
        /// <param name="display">The field that will display in the grid when displaying the recipe hierarchy.</param>
        /// <param name="source">The field that will be read from the database.</param>
        /// <param name="destination">The field that will be written to in the database.</param>
        public RecipeField(string display, string source, string destination)
        {
            Source = source;
            Display = display;
            Destination = destination;
        }
        /// <summary>
        /// Create a new RecipeField object (
        /// with initial values).
        /// </summary>
        /// <param name="display">The field that will display in the grid when displaying the recipe hierarchy.</param>
        /// <param name="source">The field that will be read from the database.</param>
        /// <param name="destination">The field that will be written to in the database.</param>
        /// <param name="value">The value to set the recipe field to.</param>
        public RecipeField(string display, string source, string destination, object value)
        {
            Source = source;
            Display = display;
            Destination = destination;
            Value = value;
        }
        /// <summary>
        /// Create a new RecipeField object.
        /// </summary>
        /// <param name="dr">Datarow from the RECIPE_FIELDS database table.</param>
        public RecipeField(DataRow dr)
        {
            // Destination and Source must be non-null strings; a null Display is left as null.
            Destination = (string)dr["Destination"];
            Source = (string)dr["Source"];
            if(dr["Display"] != DBNull.Value)
            {
                Display = (string)dr["Display"];
            }
        }
        /// <summary>
        /// A method that is called while the object is being deserialized.
        /// </summary>
        [OnDeserializing]
        internal void OnDeserializingMethod(StreamingContext context)
        {
        }
        /// <summary>
        /// Handles the deserialization of a RecipeField object.
        /// </summary>
        /// <param name="context">The StreamingContext associated with this method.</param>
        [OnDeserialized]
        internal void OnDeserializedMethod(StreamingContext context)
        {
            // When legacy backing fields were deserialized, their values override the
            // auto-property values.
            if (sDisplay != null)
            {
                Display = sDisplay;
                Value = oValue;
                Source = sSource;
                Destination = sDestination;
            }

            // A null Value falls back to the legacy oValue, which may itself be null.
            if (Value == null)
            {
                Value = oValue;
            }

            // With no display text at all, Display falls back to the source name, preferring the
            // property when the legacy field is null.
            if (Display == null && sDisplay == null)
            {
                if (sSource == null && Source != null)
                {
                    sDisplay = Source;
                    Display = Source;
                    Source = Source;
                } 
                else
                {
                    sDisplay = sSource;
                    Display = sSource;
                    Source = sSource;
                }

                // Destination keeps its property value only when the legacy field is null;
                // otherwise the legacy value wins.
                if (sDestination == null && Destination != null)
                {
                    Destination = Destination;
                } else
                {
                    Destination = sDestination;
                }
            }

        }
    }
}
