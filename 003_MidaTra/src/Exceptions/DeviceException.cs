/*
 * Base for device errors: a HardwareException that keeps the device involved, with or without a
 * message; Device stays settable after construction.
 */
using ATBLib;

namespace MidaTra.Exceptions;

public class DeviceException : HardwareException
{
    public IATBDevice Device { get; set; }

    public DeviceException(IATBDevice device)
    {
        Device = device;
    }

    public DeviceException(IATBDevice device, string message) : base(message)
    {
        Device = device;
    }
}
