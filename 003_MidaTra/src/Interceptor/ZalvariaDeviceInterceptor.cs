/*
 * Wraps a raw bus device behind an interface proxy. Reads of the last command, FillMetrics,
 * Base/Device and RawPing are answered here; every other call is recorded and then forwarded to
 * the device by reflection. RawPing times a PingEx and adds the outcome to the ping totals and to
 * a window of recent results, which FillMetrics copies out under the same lock. On both paths a
 * bus-timeout COMException becomes DeviceOfflineException.
 */
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using ATBLib;
using Castle.DynamicProxy;
using MidaTra.Exceptions;

namespace MidaTra.Interceptor;

/// <summary>
/// Makes a raw device (real or simulated) an IZalvariaDevice: each call is forwarded and recorded
/// as the last command, pings feed the metrics, and a drive that doesn't answer raises
/// DeviceOfflineException.
/// </summary>
internal class ZalvariaDeviceInterceptor : IInterceptor
{
    /// <summary>
    /// Bus timeout: the drive did not answer.
    /// </summary>
    internal const int E_TIMEOUT = -2147211452;

    /// <summary>
    /// Number of the last pings the live metrics are computed on.
    /// </summary>
    private const int LIVE_PINGS = 100;

    private readonly IATBDevice device;
    private readonly UpdateMetricsDelegate updateMetrics;
    /// <summary>
    /// Both queues gain one entry per ping and are trimmed together, so they always describe the
    /// same pings.
    /// </summary>
    private readonly Queue<double> liveDelays = new();
    private readonly Queue<bool> liveResults = new();
    private long totalPingCount;
    private long totalPingErrorCount;
    private string lastCommand = string.Empty;
    private object[] lastCommandArguments = new object[0];
    private bool lastCommandInError;

    public ZalvariaDeviceInterceptor(IATBDevice device)
    {
        this.device = device;
        updateMetrics = UpdateMetrics;
    }

    public void Intercept(IInvocation invocation)
    {
        var args = invocation.Arguments;
        switch (invocation.Method.Name)
        {
            case "get_LastCommand":
                invocation.ReturnValue = lastCommand;
                return;
            case "get_LastCommandArguments":
                invocation.ReturnValue = lastCommandArguments;
                return;
            case "get_LastCommandInError":
                invocation.ReturnValue = lastCommandInError;
                return;
            case "FillMetrics":
                FillMetrics((ZalvariaDeviceMetrics)args[0]);
                return;
            case "Base":
            case "Device":
                // Returning the proxy rather than the device keeps calls made through Base() or
                // Device() under this interceptor.
                invocation.ReturnValue = invocation.Proxy;
                return;
            case "RawPing":
                // Answered before the recording below, so pings never replace the last command.
                invocation.ReturnValue = RawPing(invocation);
                return;
        }

        lastCommand = invocation.Method.Name;
        lastCommandArguments = args;
        // Cleared before each call, so a success that follows a failure reports no error.
        lastCommandInError = false;
        try
        {
            invocation.ReturnValue = invocation.Method.Invoke(device, args);
        }
        catch (TargetInvocationException e)
        {
            lastCommandInError = true;
            // The error flag is set before rethrowing. A timeout becomes DeviceOfflineException;
            // any other exception leaves as the device threw it, with its stack trace kept.
            ExceptionDispatchInfo.Capture(Translate(e.InnerException)).Throw();
        }
    }

    /// <summary>
    /// Pings through PingEx; a failure comes back as a TargetInvocationException around the
    /// device's exception.
    /// </summary>
    private bool RawPing(IInvocation invocation)
    {
        var start = DateTime.Now;
        try
        {
            typeof(IATBDevice).GetMethod(nameof(IATBDevice.PingEx)).Invoke(device, invocation.Arguments);
            updateMetrics(start, DateTime.Now, true);
            return true;
        }
        catch (TargetInvocationException e)
        {
            // A failed ping is counted as an error before the exception leaves. Intercept does not
            // catch it, so the caller receives a TargetInvocationException around the translated
            // exception.
            updateMetrics(start, DateTime.Now, false);
            throw new TargetInvocationException(Translate(e.InnerException));
        }
    }

    private Exception Translate(Exception e)
    {
        // Only the bus timeout code is translated; every other exception, including other COM
        // errors, passes through unchanged.
        if (e is COMException com && com.ErrorCode == E_TIMEOUT)
        {
            return new DeviceOfflineException(device, com.Message);
        }
        return e;
    }

    private void UpdateMetrics(DateTime startTime, DateTime endTime, bool isOk)
    {
        // liveDelays is the one lock for both totals and both queues, and FillMetrics takes the
        // same lock.
        lock (liveDelays)
        {
            totalPingCount++;
            if (!isOk)
            {
                totalPingErrorCount++;
            }
            liveDelays.Enqueue((endTime - startTime).TotalMilliseconds);
            liveResults.Enqueue(isOk);
            // Keeps the window at LIVE_PINGS entries: the 101st ping drops the oldest entry from
            // both queues.
            if (liveDelays.Count > LIVE_PINGS)
            {
                liveDelays.Dequeue();
                liveResults.Dequeue();
            }
        }
    }

    private void FillMetrics(ZalvariaDeviceMetrics metrics)
    {
        lock (liveDelays)
        {
            metrics.TotalPingCount = totalPingCount;
            metrics.TotalPingErrorCount = totalPingErrorCount;
            // With no ping yet, only the two totals are written; the live fields keep whatever the
            // caller's object already held.
            if (liveDelays.Count == 0)
            {
                return;
            }
            // Example: 3 failures among the last 100 pings give 3 / 100.0 = 0.03. Delays are in
            // milliseconds.
            metrics.LivePingErrorRate = liveResults.Count(ok => !ok) / (double)liveResults.Count;
            metrics.LivePingDelayAvg = liveDelays.Average();
            metrics.LivePingDelayMin = liveDelays.Min();
            metrics.LivePingDelayMax = liveDelays.Max();
        }
    }
}
