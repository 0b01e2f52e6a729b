/*
 * HardwareException subtype with no data or message of its own.
 */
namespace MidaTra.Exceptions
{
    public class AldetiaInterruptedException : HardwareException
    {
        public AldetiaInterruptedException() : base()
        {
        }
    }
}
