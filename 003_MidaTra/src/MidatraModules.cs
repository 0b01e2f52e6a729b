/*
 * Holds the one bus of the process and builds every device on it, choosing in LoadDependencies
 * between the simulated bus and the native library. The calls need this order: LoadDependencies,
 * then Connect, then CreateDevice. Each device is wrapped in a proxy driven by
 * ZalvariaDeviceInterceptor, and CreateDeviceForAldetia puts an ATBDeviceProxy around that proxy.
 */
using ATBLib;
using Castle.DynamicProxy;
using MidaTra.Aldetia;
using MidaTra.AldetiaRewrite;
using MidaTra.Fake;
using MidaTra.Interceptor;
using MidaTra.Native;
using MidaTra.Properties;

namespace MidaTra;

/// <summary>
/// Entry point of the drive bus layer: loads the real or simulated bus, connects it and creates
/// the devices on it.
/// </summary>
public class MidatraModules
{
    public static MidatraModules Instance { get; } = new MidatraModules();

    private static ManagedAldetia? aldetiaRewrite;

    /// <summary>
    /// Created on first use, after LoadDependencies: ManagedAldetia creates its sensor device when
    /// it is built.
    /// </summary>
    public static ManagedAldetia AldetiaRewrite => aldetiaRewrite ??= new ManagedAldetia(Instance.smartProxy);

    private readonly ProxyGenerator generator = new ProxyGenerator();
    private IATBManager? manager;
    private IATBus? bus;
    private bool useAtbLibFake;
    private bool smartProxy;

    private MidatraModules()
    {
    }

    public void LoadDependencies(bool useAtbLibFake, bool smartProxy)
    {
        this.useAtbLibFake = useAtbLibFake;
        this.smartProxy = smartProxy;
        // With the fake, manager stays null and no native library is loaded, so CreateDevice must
        // take the pool branch.
        if (useAtbLibFake)
        {
            bus = new FakeATBus("COM");
        }
        else
        {
            manager = new NativeATBLib().LoadATB();
            bus = manager.CreateBus("COM");
        }
    }

    public void Connect(string port, int timeout)
    {
        // Before LoadDependencies, bus is null and this throws NullReferenceException. A baud rate
        // of 0 is passed here.
        bus!.Connect(port, 0, timeout);
    }

    public void Disconnect()
    {
        bus?.Disconnect();
    }

    public IZalvariaDevice CreateDevice(string type, string name, byte address)
    {
        var device = useAtbLibFake
            ? FakeATBPhysicalDevicePool.Instance.CreateProxy(type, name, address, bus!)
            : manager!.CreateDevice(type, name, address, bus!);
        return (IZalvariaDevice)generator.CreateInterfaceProxyWithoutTarget(typeof(IZalvariaDevice), new ZalvariaDeviceInterceptor(device));
    }

    public IATBDevice CreateDeviceForAldetia(string type, string name, byte address)
    {
        return new ATBDeviceProxy(CreateDevice(type, name, address));
    }

    public string DecodeError(int error)
    {
        // The timeout code gets the localized message. Any other code is shown as eight hex
        // digits: 5 gives "Error 0x00000005" and -1 gives "Error 0xFFFFFFFF".
        return error == ZalvariaDeviceInterceptor.E_TIMEOUT ? Messages.Timeout : string.Format("Error 0x{0:X8}", error);
    }
}
