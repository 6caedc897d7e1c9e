/*
 * Holds prompt requests and finds one by comparing the key to each GUID's default string form; no
 * match gives null.
 */
using System.Collections.Generic;
using System.Linq;
using AlveZa.Components.Communications;

namespace LanvoVo
{
    public class PromptRequestCollection : RestrictedCollection<PromptRequest>
    {
        public virtual PromptRequest this[string sKey]
        { get { return List.Cast<PromptRequest>().FirstOrDefault(r => r.GUID.ToString() == sKey); } }     
    }
}
