/*
 * Holds a process-wide set of 32 fake physical devices, one for each byte address 0 to 31, built
 * once when the singleton is created. CreateProxy builds a Castle dynamic proxy with no target
 * that implements IATBDevice plus the SDRV interfaces. Calls on it go to a
 * FakeATBDeviceInterceptor given this pool and the address. GetDeviceByAddress returns the
 * matching pool entry, and a static table keeps a per-address encoder ratio that reads 0 until
 * set.
 */
using ATBLib;
using Castle.Core.Internal;
using Castle.DynamicProxy;

namespace MidaTra.Fake;

public class FakeATBPhysicalDevicePool
{
    internal static FakeATBPhysicalDevicePool Instance { get; } = new FakeATBPhysicalDevicePool();

    private FakeATBPhysicalDevice[] _pool = new FakeATBPhysicalDevice[32];
    private readonly ProxyGenerator generator = new ProxyGenerator();
    private FakeATBPhysicalDevicePool()
    {
        for (byte i = 0; i < _pool.Length; i++)
        {
            _pool[i] = new FakeATBPhysicalDevice("COM", string.Empty, i, null);
        }
    }

    internal IATBDevice CreateProxy(string type, string name, byte address, IATBus bus)
    {
        return (IATBDevice)generator.CreateInterfaceProxyWithoutTarget(
            typeof(IATBDevice),
            new Type[] {
                typeof(ISDRVDevice),
                typeof(ISDRVInputOutput),
                typeof(ISDRVTrajectory),
                typeof(ISDRVSequence),
                typeof(ISDRVSequencer)
            },
            new FakeATBDeviceInterceptor(this, address));
    }

    /// <summary>
    /// Indexed by address; addresses 32 and above throw IndexOutOfRangeException, here and in
    /// GetDeviceByAddress.
    /// </summary>
    private static double[] _encoderRatio = new double[32];
    public static void setEncoderRatio(byte address, double encoderRatio)
    {
        _encoderRatio[address] = encoderRatio;
    }

    public static double GetEncoderRatio(byte address)
    {
        return _encoderRatio[address];
    }

    internal IATBDevice GetDeviceByAddress(byte address)
    {
        return _pool[address];
    }
}
