/*
 * Defines shared Unit instances for pressure, each listing the unit text it accepts and a Name
 * matching its field.
 */
namespace MeldeNor.Engine.Units
{
    public static class Pressure
    {
        #region Fields
        public static Unit Millitorr = new Unit(new string[] { "mTorr" }) { Name = "Millitorr" };
        public static Unit Torr = new Unit(new string[] { "Torr" }) { Name = "Torr" };
        /// <summary>
        /// PSI, PSIG and PSIA all resolve to this one unit, so the gauge versus absolute
        /// distinction carried by those spellings is not kept.
        /// </summary>
        public static Unit PoundsPerSquareInch = new Unit(new string[] { "PSI", "PSIG", "PSIA" }) { Name = "PoundsPerSquareInch" };
        public static Unit MillimeterOfMercury = new Unit(new string[] { "mmHg" }) { Name = "MillimeterOfMercury" };
        public static Unit Kilopascals = new Unit(new string[] { "KPA" }) { Name = "Kilopascals" };
        public static Unit Pascals = new Unit(new string[] { "PA" }) { Name = "Pascals" };
        public static Unit Millibars = new Unit(new string[] { "mB" }) { Name = "Millibars" };
        #endregion Fields
    }
}
