/*
 * Holds only a static Open flag and an empty constructor.
 */
namespace TelraNix.GaldeRix
{
    public class BoschBridge
    {
        public static bool Open { get; set; } = false;

        public BoschBridge()
        {
        }
    }
}
