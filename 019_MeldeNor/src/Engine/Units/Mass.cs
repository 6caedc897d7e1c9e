/*
 * Holds shared Unit instances for mass, one per field, each with its accepted spellings and a Name
 * equal to the field name.
 */
namespace MeldeNor.Engine.Units
{
    public static class Mass
    {
        #region Fields
        public static Unit Milligrams = new Unit(new string[] { "mG" }) { Name = "Milligrams" };
        public static Unit Kilograms = new Unit(new string[] { "Kg" }) { Name = "Kilograms" };
        public static Unit Grams = new Unit(new string[] { "g" }) { Name = "Grams" };
        public static Unit Pounds = new Unit(new string[] { "Lb" }) { Name = "Pounds" };
        /// <summary>
        /// A plain "oz" here means mass, while the volume unit uses "fl oz" or "floz".
        /// </summary>
        public static Unit Ounces = new Unit(new string[] { "oz" }) { Name = "Ounces" };
        #endregion Fields
    }
}
