/*
 * Root of the hardware error types: an Exception with an optional message.
 */
namespace MidaTra.Exceptions;

public class HardwareException : Exception
{
    public HardwareException()
    {
    }

    public HardwareException(string message) : base(message)
    {
    }
}
