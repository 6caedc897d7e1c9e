using System;
using System.Collections.Generic;
using System.Linq;

namespace LanvoVo
{
    /// <summary>
    /// This class is a collection of RecipeField objects.
    /// </summary>
    [Serializable()]
    public class RecipeFieldCollection : RestrictedCollection<RecipeField>
    {
        /// <summary>
        /// Defines an indexer for the RecipeFieldCollection class that allows for retrieval of a RecipeField object 
        /// in the collection using a string key, which represents the Source property of the RecipeField object.
        /// </summary>
        /// <param name="key">The string key for the desired RecipeField object, which represents the Source property of the RecipeField object.</param>
        /// <returns>The RecipeField object in the collection that matches the given key (i.e., whose Source property equals the key), or null if not found.</returns>
        public RecipeField this[string key]
        { get { return List.Cast<RecipeField>().FirstOrDefault(field => field.Source == key); } }
    }
}
