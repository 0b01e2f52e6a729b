/*
 * Runs the simulated bus end to end through MidatraModules. The static constructor loads the fake
 * bus and connects once for the whole class. The tests that create drives each use a different
 * address.
 */
using System.Runtime.InteropServices;
using ATBLib;
using MidaTra;
using MidaTra.Exceptions;

namespace MidaTra.Tests;

public class BusTests
{
    static BusTests()
    {
        MidatraModules.Instance.LoadDependencies(true, false);
        MidatraModules.Instance.Connect("COM1", 200);
    }

    private static IZalvariaDevice Drive(byte address)
    {
        var device = MidatraModules.Instance.CreateDevice("SmartDRIVE", "Stepper " + address, address);
        // Sets the position limits to 0..5000; the out-of-limits test depends on 9000 lying beyond
        // them.
        device.SetPar32((short)SDRVPars.INTER_POS_MIN, 0);
        device.SetPar32((short)SDRVPars.INTER_POS_MAX, 5000);
        return device;
    }

    private static void WaitDone(IZalvariaDevice device)
    {
        // Polls up to 500 times at 10 ms, about 5 s. On timeout it returns silently and leaves the
        // failure to the position assertion.
        for (int i = 0; i < 500 && device.Status().IsTrjDone == 0; i++)
        {
            Thread.Sleep(10);
        }
    }

    [Fact]
    public void GotoWithinLimitsReachesTarget()
    {
        var device = Drive(3);
        device.Goto(1234);
        Assert.Equal("Goto", device.LastCommand);
        Assert.False(device.LastCommandInError);
        WaitDone(device);
        Assert.Equal(1234, device.Status().Position);
    }

    [Fact]
    public void GotoOutsideLimitsFailsAndIsRecorded()
    {
        var device = Drive(4);
        var e = Assert.Throws<COMException>(() => device.Goto(9000));
        // Only the timeout code is translated, so this drive error still arrives as a
        // COMException.
        Assert.Equal(unchecked((int)0x80042727), e.ErrorCode);
        Assert.Equal("Goto", device.LastCommand);
        // The arguments are recorded even when the call fails.
        Assert.Equal(9000, device.LastCommandArguments[0]);
        Assert.True(device.LastCommandInError);
    }

    [Fact]
    public void DriveAtAddressZeroRaisesDeviceException()
    {
        var device = MidatraModules.Instance.CreateDevice("SmartDRIVE", string.Empty, 0);
        // SetAddress passes through the recording interceptor to the fake one, which only changes
        // the address it looks up. The same proxy then answers from address 5.
        Assert.Throws<DeviceException>(() => device.PingEx(0));
        device.SetAddress(5);
        device.PingEx(0);
        Assert.Equal(5, device.Address());
    }

    [Fact]
    public void PingsFeedTheMetrics()
    {
        var device = Drive(6);
        for (int i = 0; i < 3; i++)
        {
            Assert.True(device.RawPing(0));
        }
        var metrics = new ZalvariaDeviceMetrics();
        device.FillMetrics(metrics);
        // Each RawPing counts once; three successes give a live error rate of 0 / 3 = 0.
        Assert.Equal(3, metrics.TotalPingCount);
        Assert.Equal(0, metrics.TotalPingErrorCount);
        Assert.Equal(0, metrics.LivePingErrorRate);
    }

    private class NoProgress : MidaTra.AldetiaRewrite.ICYProgress
    {
        public int OnProgress() => 0;
    }

    [Fact]
    public void AldetiaReadsTheSimulatedSensor()
    {
        var aldetia = MidatraModules.AldetiaRewrite;
        var config = new MidaTra.AldetiaRewrite.CYAlignConfig { Channel1 = 1, Channel2 = 2, FilterStrength = 3 };
        aldetia.ReadOneSensorFiltered(0, new NoProgress(), config);
        Assert.True(aldetia.IsCellOK());
        Assert.Equal(5, aldetia.GetCellRaw());
        // Built on first access; later accesses return the same instance.
        Assert.Same(aldetia, MidatraModules.AldetiaRewrite);
    }
}
