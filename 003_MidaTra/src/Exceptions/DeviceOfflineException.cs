/*
 * DeviceException subtype whose one constructor requires both device and message.
 */
using ATBLib;

namespace MidaTra.Exceptions;

public class DeviceOfflineException : DeviceException
{
    public DeviceOfflineException(IATBDevice device, string message) : base(device, message)
    {
    }
}
