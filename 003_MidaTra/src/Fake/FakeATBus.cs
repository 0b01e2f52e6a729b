/*
 * Fake bus that records the settings passed to Connect and always reports itself connected.
 * Disconnect and TraceLevel do nothing, so the stored port and settings remain after a disconnect.
 */
using ATBLib;

namespace MidaTra.Fake;

internal class FakeATBus : IATBus
{
    private string type;
    private string port;
    private int baudrate;
    private int timeout;
    /// <summary>
    /// Starts at -1, the same value Connect uses when its retries argument is omitted.
    /// </summary>
    private int retries = -1;

    public FakeATBus(string type)
    {
        this.type = type;
    }

    public void Connect(string port, int baudrate = 0, int timeout = 0, int retries = -1)
    {
        this.port = port;
        this.baudrate = baudrate;
        this.timeout = timeout;
        this.retries = retries;
    }

    public void Disconnect()
    {
    }

    public short Get(byte Address, short Index)
    {
        throw new NotImplementedException();
    }

    public IATBDeviceInfo Identify(byte Address)
    {
        throw new NotImplementedException();
    }

    public bool IsConnected()
    {
        return true;
    }

    public void LockBaudrate(int Baudrate, int Timeout)
    {
        throw new NotImplementedException();
    }

    public bool Ping(byte Address, int Timeout)
    {
        throw new NotImplementedException();
    }

    public void PingEx(byte Address, int Timeout)
    {
        throw new NotImplementedException();
    }

    /// <summary>
    /// Names only indexes below 3: 0, 1 and 2 give COM0, COM1 and COM2, while 3 or more gives an
    /// empty string. Negative indexes also pass the check, so -1 yields COM-1.
    /// </summary>
    public string Port(int index)
    {
        if (index < 3)
        {
            return "COM" + index;
        }

        return string.Empty;
    }

    public void Run(ref ATBCmd pCmd, out ATBRsp pRsp, int Timeout = 0, int Retries = -1)
    {
        throw new NotImplementedException();
    }

    public int Scan(byte start, byte end, double timeslot, int Timeout, out ATBRsp pRsp)
    {
        throw new NotImplementedException();
    }

    public void TraceLevel(int Level = 0)
    {
    }
}
