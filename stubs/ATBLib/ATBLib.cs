// Stand-in for the drive bus's COM interop library (a device driver that can't be had here):
// types and members only, no behaviour. The simulated drives of 003_MidaTra/src/Fake do the work.
using System;
using System.Runtime.InteropServices;

namespace ATBLib
{
    public interface IATBManager
    {
        IATBus CreateBus(string type);
        IATBDevice CreateDevice(string type, string name, byte address, IATBus bus);
    }

    public interface IATBDeviceInfo
    {
    }

    public interface IProgressCallback
    {
    }

    public interface IATBus
    {
        void Connect(string port, int baudrate = 0, int timeout = 0, int retries = -1);
        void Disconnect();
        short Get(byte Address, short Index);
        IATBDeviceInfo Identify(byte Address);
        bool IsConnected();
        void LockBaudrate(int Baudrate, int Timeout);
        bool Ping(byte Address, int Timeout);
        void PingEx(byte Address, int Timeout);
        string Port(int index);
        void Run(ref ATBCmd pCmd, out ATBRsp pRsp, int Timeout = 0, int Retries = -1);
        int Scan(byte start, byte end, double timeslot, int Timeout, out ATBRsp pRsp);
        void TraceLevel(int Level = 0);
    }

    public interface IATBDevice
    {
        byte Address();
        void Attach(IATBus bus);
        IATBus Bus();
        void Debug(int data = 0);
        void Detach();
        int Execute(byte command, [Optional, DefaultParameterValue(0)] ref int pDataIn);
        int ExecuteLE(byte command, int dataIn, [Optional, DefaultParameterValue(0)] ref int pExtraIn);
        int ExecuteLL(byte command, int dataIn, int extraIn);
        int ExecuteSSE(byte command, short dataInL, short dataInH, [Optional, DefaultParameterValue(0)] ref int pExtraIn);
        int ExecuteSSL(byte command, short dataInL, short dataInH, int extraIn);
        IATBus GetBus();
        short GetPar(short index);
        int GetPar32(short index);
        IATBDeviceInfo Identify();
        void LoadPars(int flags = 0);
        void Mode(int newMode, int timeout = 250);
        bool Ping(int timeout = 0);
        void PingEx(int timeout = 0);
        int Read(short index);
        void Reset();
        ATBRsp Response();
        void ResponsePtr(IntPtr ppRsp);
        void SavePars(int flags = 0);
        void SetAddress(byte address);
        short SetPar(short index, short newValue);
        int SetPar32(short index, int newValue);
        int Wait(int timeout, int cookie, ref int pData, int interval, IProgressCallback pEvent);
        int WaitFlags(int timeout, int flgMask, int flgValue, int cookie, ref int pData);
        void WaitSetup(int cookie, int interval, IProgressCallback pEvent);
        int Write(short index, int newValue);
    }

    public interface ISDRVDevice : IATBDevice
    {
        IntPtr ReadStatus();
        SDRVStatus Status();
        IntPtr StatusPtr();
        IntPtr UpdateStatusFrom(ref ATBRsp pRsp);
    }

    public interface ISDRVTrajectory
    {
        ISDRVDevice Base();
        ISDRVDevice Device();
        void Goto(int pos, short vel = 0, short acc = 0, int timeout = 0);
        void Init(short what);
        void Step(int Dist, short Vel = 0, short Acc = 0, int Timeout = 0);
        void Stop(short Dec = 0, int Timeout = 0);
        int Wait(int Timeout);
        void start(short Vel, short Acc = 0, int Timeout = 0);
    }

    public interface ISDRVInputOutput
    {
        void ClearCaptures(byte ActClr, byte RevClr);
        void GetInputs(out byte pSta, out byte pChg, out byte pAct, out byte pRev);
        short Refresh(byte OutSet, byte OutClr, byte ActClr, byte RevClr, out byte pSta, out byte pChg, out byte pAct, out byte pRev);
        void SetOutputs(byte outSet, byte outClr);
    }

    public interface ISDRVSequence
    {
    }

    public interface ISDRVSequencer
    {
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct ATBCmd
    {
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct ATBRsp
    {
        public short STA;
        public short TAG;
        public int DAT;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct SDRVStatus
    {
        public int Position;
        public short RspTAG;
        public int RspDAT;
        public short Mode;
        public short DevStatus;
        public short AlmStatus;
        public short TrjStatus;
        public short SeqStatus;
        public short SeqIndex;
        public short SeqSize;
        public short InMotion;
        public short IsAlarm;
        public short IsBusy;
        public short IsLimited;
        public short IsNegLimited;
        public short IsPosLimited;
        public short IsSeqBusy;
        public short IsSeqIdle;
        public short IsSeqRunning;
        public short IsSeqSuspended;
        public short IsSignaled;
        public short IsStalled;
        public short IsTriggered;
        public short IsTrjDone;
    }

    public enum SDRVMode
    {
        MODE_OPENLOOP = 1,
        MODE_TGP = 3,
        Advanced = 3,
    }

    public enum SDRVPars : short
    {
        PARAM_UNIT_POS = 2,
        PARAM_UNIT_VEL = 3,
        PARAM_CUR_IDLE = 4,
        PARAM_CUR_RUN = 5,
        PARAM_CUR_ACC = 6,
        PARAM_CUR_MAX = 7,
        PARAM_LIMIT_POS = 8,
        PARAM_LIMIT_NEG = 9,
        PARAM_TRJ_FLAGS = 10,
        STD_VEL_MAX = 20,
        INTER_POS_MIN = 26,
        INTER_POS_MAX = 28,
    }
}
