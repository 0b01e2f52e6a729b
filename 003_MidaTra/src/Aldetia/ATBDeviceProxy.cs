/*
 * Wraps one IZalvariaDevice and exposes it under the device, status, trajectory, input/output and
 * extension interfaces. Calls pass to the wrapped object with their arguments and ref/out values
 * unchanged. The proxy keeps no state beyond the references set in the constructor, so it imposes
 * no call order of its own; any ordering rules belong to the wrapped device. Base and Device
 * return the proxy itself, so callers stay on this layer.
 */
using ATBLib;

namespace MidaTra.Aldetia;

/// <summary>
/// Asks COM interop to marshal this type with the Automation (type-library) marshaler instead of a
/// custom proxy and stub.
/// </summary>
[System.Runtime.InteropServices.AutomationProxy(true)]
public class ATBDeviceProxy : IZalvariaDevice, ISDRVDevice, IATBDevice, ISDRVTrajectory, ISDRVInputOutput, IZalvariaDeviceExtension
{
    /// <summary>
    /// The one constructor argument, stored as each interface so every call forwards with no cast;
    /// this works because IZalvariaDevice derives from them all.
    /// </summary>
    private IZalvariaDevice zalvariaDevice;

    // ATB
    private IATBDevice device;
    private ISDRVDevice sdrvDevice;
    private ISDRVTrajectory trajectory;
    private ISDRVInputOutput io;

    /// <summary>
    /// A null argument is stored in all five fields as is, so the NullReferenceException comes at
    /// the first forwarded call, not at construction.
    /// </summary>
    public ATBDeviceProxy(IZalvariaDevice device)
    {
        this.zalvariaDevice = device;
        this.device = device;
        this.sdrvDevice = device;
        this.trajectory = device;
        this.io = device;
    }

    public byte Address()
    {
        return device.Address();
    }

    public void Attach(IATBus bus)
    {
        device.Attach(bus);
    }

    public IATBus Bus()
    {
        return device.Bus();
    }

    public void Debug(int data = 0)
    {
        throw new NotImplementedException();
    }

    public void Detach()
    {
        device.Detach();
    }

    /// <summary>
    /// C# allows no default value on a ref parameter, so Optional and DefaultParameterValue record
    /// the default 0 in metadata; whatever the wrapped device writes to pDataIn reaches the caller
    /// through the ref.
    /// </summary>
    public int Execute(byte command, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(0)] ref int pDataIn)
    {
        return device.Execute(command, ref pDataIn);
    }

    public int ExecuteLE(byte command, int dataIn, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(0)] ref int pExtraIn)
    {
        return device.ExecuteLE(command, dataIn, ref pExtraIn);
    }

    public int ExecuteLL(byte command, int dataIn, int extraIn)
    {
        return device.ExecuteLL(command, dataIn, extraIn);
    }

    public int ExecuteSSE(byte command, short dataInL, short dataInH, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(0)] ref int pExtraIn)
    {
        return device.ExecuteSSE(command, dataInL, dataInH, ref pExtraIn);
    }

    public int ExecuteSSL(byte command, short dataInL, short dataInH, int extraIn)
    {
        return device.ExecuteSSL(command, dataInL, dataInH, extraIn);
    }

    public IATBus GetBus()
    {
        return device.GetBus();
    }

    public short GetPar(short index)
    {
        return device.GetPar(index);
    }

    public int GetPar32(short index)
    {
        return device.GetPar32(index);
    }

    public IATBDeviceInfo Identify()
    {
        return device.Identify();
    }

    public void LoadPars(int flags = 0)
    {
        device.LoadPars(flags);
    }

    /// <summary>
    /// Optional-parameter defaults are bound from the compile-time type: the 250 here is used only
    /// for calls made on an ATBDeviceProxy reference, while calls through IATBDevice use that
    /// interface's own declared default.
    /// </summary>
    public void Mode(int newMode, int timeout = 250)
    {
        device.Mode(newMode, timeout);
    }

    public bool Ping(int timeout = 0)
    {
        return device.Ping(timeout);
    }

    public void PingEx(int timeout)
    {
        device.PingEx(timeout);
    }

    public int Read(short index)
    {
        return device.Read(index);
    }

    public void Reset()
    {
        device.Reset();
    }

    public ATBRsp Response()
    {
        return device.Response();
    }

    /// <summary>
    /// The pointer is handed on as a plain number; the proxy neither reads nor writes the memory it
    /// points to.
    /// </summary>
    public void ResponsePtr(nint ppRsp)
    {
        device.ResponsePtr(ppRsp);
    }

    public void SavePars(int flags = 0)
    {
        device.SavePars(flags);
    }

    public void SetAddress(byte address)
    {
        device.SetAddress(address);
    }

    public short SetPar(short index, short newValue)
    {
        return device.SetPar(index, newValue);
    }

    public int SetPar32(short index, int newValue)
    {
        return device.SetPar32(index, newValue);
    }

    /// <summary>
    /// Shares its name with the one-argument trajectory Wait further down; the overloads differ by
    /// parameter count, so one class satisfies both interfaces.
    /// </summary>
    public int Wait(int timeout, int cookie, ref int pData, int interval, IProgressCallback pEvent)
    {
        return device.Wait(timeout, cookie, ref pData, interval, pEvent);
    }

    public int WaitFlags(int timeout, int flgMask, int flgValue, int cookie, ref int pData)
    {
        return device.WaitFlags(timeout, flgMask, flgValue, cookie, ref pData);
    }

    public void WaitSetup(int cookie, int interval, IProgressCallback pEvent)
    {
        device.WaitSetup(cookie, interval, pEvent);
    }

    public int Write(short index, int newValue)
    {
        return device.Write(index, newValue);
    }

    // ISDRVDevice

    public nint ReadStatus()
    {
        return sdrvDevice.ReadStatus();
    }

    public SDRVStatus Status()
    {
        return sdrvDevice.Status();
    }

    public nint StatusPtr()
    {
        return sdrvDevice.StatusPtr();
    }

    /// <summary>
    /// The response struct is passed by reference, so any change the wrapped device makes to it is
    /// seen by the caller.
    /// </summary>
    public nint UpdateStatusFrom(ref ATBRsp pRsp)
    {
        return sdrvDevice.UpdateStatusFrom(ref pRsp);
    }

    /// <summary>
    /// Returns the proxy rather than the wrapped device, so code that asks for the base device
    /// keeps going through this forwarding layer.
    /// </summary>
    public ISDRVDevice Base()
    {
        return this;
    }

    public ISDRVDevice Device()
    {
        return this;
    }

    /// <summary>
    /// Omitted vel, acc and timeout arrive as 0 and are forwarded as 0; how a zero is read is
    /// decided by the wrapped device, not here.
    /// </summary>
    public void Goto(int pos, short vel = 0, short acc = 0, int timeout = 0)
    {
        trajectory.Goto(pos, vel, acc, timeout);
    }

    public void Init(short what)
    {
        trajectory.Init(what);
    }

    public void Step(int dist, short vel = 0, short acc = 0, int timeout = 0)
    {
        trajectory.Step(dist, vel, acc, timeout);
    }

    public void Stop(short dec = 0, int timeout = 0)
    {
        trajectory.Stop(dec, timeout);
    }

    public int Wait(int timeout)
    {
        return trajectory.Wait(timeout);
    }

    /// <summary>
    /// The lowercase name must match the member declared by ISDRVTrajectory for the implicit
    /// interface mapping to hold.
    /// </summary>
    public void start(short vel, short acc = 0, int timeout = 0)
    {
        trajectory.start(vel, acc, timeout);
    }

    public void ClearCaptures(byte actClr, byte revClr)
    {
        io.ClearCaptures(actClr, revClr);
    }

    public void GetInputs(out byte pSta, out byte pChg, out byte pAct, out byte pRev)
    {
        io.GetInputs(out pSta, out pChg, out pAct, out pRev);
    }

    /// <summary>
    /// The short result and all four out bytes come from the wrapped device and are returned
    /// untouched.
    /// </summary>
    public short Refresh(byte outSet, byte outClr, byte actClr, byte revClr, out byte pSta, out byte pChg, out byte pAct, out byte pRev)
    {
        return io.Refresh(outSet, outClr, actClr, revClr, out pSta, out pChg, out pAct, out pRev);
    }

    public void SetOutputs(byte outSet, byte outClr)
    {
        io.SetOutputs(outSet, outClr);
    }

    /// <summary>
    /// Forwarded to the wrapped device, as are the extension members below.
    /// </summary>
    public string LastCommand
    {
        // Read from the wrapped device on every access, so the value follows its latest command
        // with no copy kept in the proxy.
        get
        {
            return zalvariaDevice.LastCommand;
        }
    }

    public object[] LastCommandArguments
    {
        get
        {
            return zalvariaDevice.LastCommandArguments;
        }
    }

    public bool LastCommandInError
    {
        get
        {
            return zalvariaDevice.LastCommandInError;
        }
    }

    public bool RawPing(int timeout = 0)
    {
        return zalvariaDevice.RawPing(timeout);
    }

    public void FillMetrics(ZalvariaDeviceMetrics metrics)
    {
        zalvariaDevice.FillMetrics(metrics);
    }
}
