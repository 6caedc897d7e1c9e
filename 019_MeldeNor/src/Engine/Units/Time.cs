/*
 * Defines shared Unit instances for time, each built from its accepted spellings and a Name
 * matching its field.
 */
namespace MeldeNor.Engine.Units
{
    public static class Time
    {
        #region Fields
        /// <summary>
        /// The single letters S, M and H are aliases of Seconds, Minutes and Hours.
        /// </summary>
        public static Unit Seconds = new Unit(new string[] { "Sec", "Sec(s)", "S" }) { Name = "Seconds" };
        public static Unit Minutes = new Unit(new string[] { "Min", "Min(s)", "M" }) { Name = "Minutes" };
        public static Unit Hours = new Unit(new string[] { "HR", "HR(s)", "H", "Hour", "Hour(s)" }) { Name = "Hours" };
        #endregion Fields
    }
}
