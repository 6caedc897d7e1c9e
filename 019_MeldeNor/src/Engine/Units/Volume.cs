/*
 * Defines shared Unit instances for volume, each with its accepted spellings and a Name equal to
 * the field name.
 */
namespace MeldeNor.Engine.Units
{
    public static class Volume
    {
        #region Fields
        public static Unit FluidOunces = new Unit(new string[] { "fl oz", "floz" }) { Name = "FluidOunces" };
        public static Unit Liter = new Unit(new string[] { "L" }) { Name = "Liter" };
        public static Unit Milliliter = new Unit(new string[] { "mL" }) { Name = "Milliliter" };
        /// <summary>
        /// Both Gal and Gallons map here. Per-minute spellings such as Gal./min belong to
        /// Flow.GallonsPerMinute instead.
        /// </summary>
        public static Unit Gallon = new Unit(new string[] { "Gal", "Gallons" }) { Name = "Gallon" };
        public static Unit Quart = new Unit(new string[] { "QT", "QT(s)" }) { Name = "Quart" };
        public static Unit Pint = new Unit(new string[] { "PT", "pts" }) { Name = "Pint" };
        #endregion Fields
    }
}
