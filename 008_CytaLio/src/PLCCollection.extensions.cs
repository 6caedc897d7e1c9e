/*
 * Lets the PLC collection be searched by name.
 */
using System.Linq;

namespace CytaLio
{
    public partial class PLCCollection
    {
        public virtual PLC this[string sPLCName]
        {
            get
            {
                // The string comparison is ordinal and case-sensitive. When names repeat, the
                // earliest match in list order is returned, and null is returned when nothing
                // matches.
                var matchingPlcs = List.Cast<PLC>().Where(p => p.Name == sPLCName);
                if (matchingPlcs.ToArray().Length > 0)
                {
                    return matchingPlcs.ToArray()[0];
                }
                else
                {
                    return null;
                }
            }
        }
    }
}
