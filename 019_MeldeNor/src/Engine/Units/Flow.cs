/*
 * Defines shared Unit instances for flow rates, each built from the spellings it is known by plus
 * a Name matching its field.
 */
namespace MeldeNor.Engine.Units
{
    public static class Flow
    {
        #region Fields
        /// <summary>
        /// Mass-per-time and volume-per-time rates sit together here, with either seconds
        /// (PoundsPerSecond) or minutes (GallonsPerMinute) as the time base.
        /// </summary>
        public static Unit OuncesPerSecond = new Unit(new string[] { "oz/s", "oz/sec" }) { Name = "OuncesPerSecond" };
        public static Unit PoundsPerSecond = new Unit(new string[] { "Lbs. / Sec.", "lbs/sec" }) { Name = "PoundsPerSecond" };
        public static Unit GallonsPerMinute = new Unit(new string[] { "Gallons/min", "Gal./min" }) { Name = "GallonsPerMinute" };
        public static Unit LitersPerMinute = new Unit(new string[] { "Liter/min", "L./min" }) { Name = "LitersPerMinute" };
        public static Unit GramsPerMinute = new Unit(new string[] { "grams/min", "g/min" }) { Name = "GramsPerMinute" };
        #endregion Fields
    }
}
