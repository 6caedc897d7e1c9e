/*
 * Lists the device kinds the program tells apart, one enum member for each.
 */
namespace CytaLio.Device
{
    public enum DeviceType
    {
        P3000,
        E3000,
        HLD6000,
        HYPOT
    }
}
