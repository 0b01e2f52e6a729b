/*
 * Gives a proxy with no target the behaviour of a simulated drive, which is looked up in the pool
 * by address on every call. A SetAddress call therefore moves all later calls to another drive
 * without rebuilding the proxy.
 */
using System.Reflection;
using System.Runtime.ExceptionServices;
using Castle.DynamicProxy;

namespace MidaTra.Fake;

/// <summary>
/// Sends each call of a target-less device proxy to the simulated drive at its address.
/// </summary>
internal class FakeATBDeviceInterceptor : IInterceptor
{
    private readonly FakeATBPhysicalDevicePool pool;
    private byte address;

    public FakeATBDeviceInterceptor(FakeATBPhysicalDevicePool pool, byte address)
    {
        this.pool = pool;
        this.address = address;
    }

    public void Intercept(IInvocation invocation)
    {
        switch (invocation.Method.Name)
        {
            case "SetAddress":
                // Only the stored address changes; no drive is called.
                address = (byte)invocation.Arguments[0];
                return;
            case "Base":
            case "Device":
                invocation.ReturnValue = invocation.Proxy;
                return;
        }

        try
        {
            // Reflection wraps whatever the drive throws; rethrowing the inner exception through
            // ExceptionDispatchInfo keeps its type and stack trace for the caller.
            invocation.ReturnValue = invocation.Method.Invoke(pool.GetDeviceByAddress(address), invocation.Arguments);
        }
        catch (TargetInvocationException e)
        {
            ExceptionDispatchInfo.Capture(e.InnerException).Throw();
        }
    }
}
