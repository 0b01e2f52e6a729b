/*
 * Message-less HardwareException subtype, told apart from others only by type.
 */
namespace MidaTra.Exceptions;

public class BusUnpluggedException : HardwareException
{
    public BusUnpluggedException() : base()
    {
    }
}
