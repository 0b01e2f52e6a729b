/*
 * Internal DeviceException subtype holding only the device, with no message.
 */
using ATBLib;

namespace MidaTra.Exceptions;

internal class DeviceNoResponseException : DeviceException
{
    public DeviceNoResponseException(IATBDevice device) : base(device)
    {
    }
}
