using ATBLib;

namespace MidaTra
{
    /// <summary>
    /// A drive as the services see it: the bus interfaces of the device plus the recorded last
    /// command and the ping metrics.
    /// </summary>
    public interface IZalvariaDevice : IATBDevice, ISDRVDevice, ISDRVTrajectory, ISDRVInputOutput, IZalvariaDeviceExtension
    {
    }
}
