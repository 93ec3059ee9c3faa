/*
 * Numbers the supported device kinds 1 through 0xA; None is 0, the default of an unset field.
 */
namespace Jalvanor.Constants
{
    public enum EnumDeviceTypes
    {
        None = 0,
        NBM = 0x1,
        LT = 0x2,
        XT = 0x3,
        XToption = 0x4,
        NS3 = 0x5,
        RM2 = 0x6,
        NBM5G = 0x7,
        EHP50C = 0x8,
        EHP200A = 0x9,
        BroadbandServer = 0xA
    }
}
