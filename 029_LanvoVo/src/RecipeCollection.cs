using System;
using System.Collections.Generic;
using System.Linq;

namespace LanvoVo
{
    /// <summary>
    /// This class is a collection of Recipe objects.
    /// </summary>
    [Serializable()]
    public class RecipeCollection : RestrictedCollection<Recipe>
    {
        /// <summary>
        /// Defines an indexer for the RecipeCollection class that allows for retrieval of a Recipe object 
        /// in the collection using a string key.
        /// </summary>
        /// <param name="sKey">The string key for the desired Recipe object.</param>
        /// <returns>The Recipe object in the collection that matches the given key, or null if not found.</returns>
        public Recipe this[string sKey]
        { get { return List.Cast<Recipe>().FirstOrDefault(R => R.Name == sKey); } }
    }
}
