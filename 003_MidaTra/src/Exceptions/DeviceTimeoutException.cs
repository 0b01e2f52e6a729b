/*
 * Public DeviceException subtype carrying the device and no message.
 */
using ATBLib;

namespace MidaTra.Exceptions;

public class DeviceTimeoutException : DeviceException
{
    public DeviceTimeoutException(IATBDevice device) : base(device)
    {
    }
}
