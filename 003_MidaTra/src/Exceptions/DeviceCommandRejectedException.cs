/*
 * Internal DeviceException subtype that records the device but sets no message.
 */
using ATBLib;

namespace MidaTra.Exceptions;

internal class DeviceCommandRejectedException : DeviceException
{
    public DeviceCommandRejectedException(IATBDevice device) : base(device)
    {
    }
}
