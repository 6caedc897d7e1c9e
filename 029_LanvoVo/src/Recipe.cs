/*
 * Builds a recipe from one database row plus the rows of its fields, turning each field row into a
 * RecipeField held in a RecipeFieldCollection. Most columns are cast straight to string or bool,
 * so they must be present and non-null. KeyComponentMaster, XAMLFile and RequiresRevisionLogs are
 * the columns checked for DBNull. The nested enum lists revision actions with readable
 * descriptions attached.
 */
using AlveZa.Global;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml.Serialization;

namespace LanvoVo
{
    /// <summary>
    /// This class contains a collection of RecipeField Objects.
    /// </summary>
    [Serializable()]
    public class Recipe
    {
        /// <summary>
        /// Each action carries a Description attribute with its readable name; for example,
        /// AddByCopy reads as "Addition By Copy".
        /// </summary>
        [Serializable()]
        public enum RecipeRevisionActions
        {
            [System.ComponentModel.Description("Addition")]
            Add,
            [System.ComponentModel.Description("Addition By Copy")]
            AddByCopy,
            [System.ComponentModel.Description("Removal")]
            Remove,
            [System.ComponentModel.Description("Update")]
            Update,
            [System.ComponentModel.Description("Global Update")]
            GlobalUpdate,
            [System.ComponentModel.Description("Multi Update")]
            MultiUpdate
        }

        /// <summary>
        /// Starts empty; the constructor appends one RecipeField per entry of drFields.
        /// </summary>
        private RecipeFieldCollection colRecipeFields = new RecipeFieldCollection();
        private Dictionary<string, object> dictRecipeTableValues = new Dictionary<string, object>();
        /// <summary>
        /// The constructor always overwrites this from the Display column.
        /// </summary>
        private string sDisplay = "Default Recipe";
        /// <summary>
        /// Stays an empty string when the KeyComponentMaster column is DBNull.
        /// </summary>
        private string sKeyComponentMaster = "";
        private string sRunThisModelCircuit;
        private string sTriggerField;
        private string sSourceTable;
        private string sLookupField;
        private bool bShowToUser;
        private bool bRequiresRevisionLogs;
        private string sRecipeXAMLFile;
        private string sName;

        public string RecipeXAMLFile { get => sRecipeXAMLFile; set => sRecipeXAMLFile = value; }
        /// <summary>
        /// The constructor leaves this dictionary empty.
        /// </summary>
        public Dictionary<string, object> RecipeTableValues { get => dictRecipeTableValues; set => dictRecipeTableValues = value; }
        public string KeyComponentMaster { get => sKeyComponentMaster; set => sKeyComponentMaster = value; }
        public string RunThisModelCircuit { get => sRunThisModelCircuit; set => sRunThisModelCircuit = value; }

        /// <summary>
        /// Create a new Recipe Object based on a datarow.
        /// </summary>
        /// <param name="dr">A datarow from the RECIPE database table.</param>
        public Recipe(DataRow dr, DataRow[] drFields)
        {
            // A direct cast throws InvalidCastException on DBNull, so SourceTable, Display,
            // LookupField, Name, TriggerField and ShowToUser must all be filled in the row.
            sSourceTable = (string)dr["SourceTable"];
            if (dr["KeyComponentMaster"] != DBNull.Value)
            {
                sKeyComponentMaster = (string)dr["KeyComponentMaster"];
            }
            sDisplay = (string)dr["Display"];
            sLookupField = (string)dr["LookupField"];
            sName = (string)dr["Name"];
            sTriggerField = (string)dr["TriggerField"];
            bShowToUser = (bool)dr["ShowToUser"];

            // A DBNull XAMLFile becomes an empty string rather than null.
            sRecipeXAMLFile = dr["XAMLFile"] is DBNull ? "" : (string)dr["XAMLFile"];

            // The DBNull check runs first and short-circuits the cast, so a missing value reads as
            // false.
            bRequiresRevisionLogs = !(dr["RequiresRevisionLogs"] is DBNull) && (bool)dr["RequiresRevisionLogs"];

            // Fields keep their array order; an empty array leaves the recipe with no fields.
            for (int c = 0; c <= drFields.Length - 1; c++)
            {
                colRecipeFields.Add(new RecipeField(drFields[c]));
            }
        }

        public bool ShowToUser { get => bShowToUser; set => bShowToUser = value; }
        public string TriggerField { get => sTriggerField; set => sTriggerField = value; }
        public string Name { get => sName; set => sName = value; }

        /// <summary>
        /// Retrieves or sets the display text of the Recipe object.
        /// </summary>
        /// <returns>The display text of the Recipe object.</returns>
        public string Display { get => sDisplay; set => sDisplay = value; }

        public string LookupField { get => sLookupField; set => sLookupField = value; }
        public string SourceTable { get => sSourceTable; set => sSourceTable = value; }
        public RecipeFieldCollection RecipeFields { get => colRecipeFields; set => colRecipeFields = value; }
        public bool RequiresRevisionLogs { get => bRequiresRevisionLogs; set => bRequiresRevisionLogs = value; }
    }
}
