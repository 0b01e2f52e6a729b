using System;
using System.Threading;
using ATBLib;
using log4net;
using System.Runtime.InteropServices;
using MidaTra.Exceptions;

namespace MidaTra.Fake
{
    /// <summary>
    /// Emulates ATB devices communication (without actually using the devices)
    /// Because of complexity of ISDRVDevice and ISDRVSequence rich COM interfaces,
    /// it contains an old "rigid and legacy" implementation of Motor controller
    /// </summary>
    internal class FakeATBPhysicalDevice : IATBDevice, ISDRVDevice, ISDRVTrajectory, ISDRVInputOutput, ISDRVSequence, ISDRVSequencer, IDisposable
    {
        /// <summary>
        /// Used by PingEx and just before the motor lands on its destination; with 0, Thread.Sleep
        /// only gives up the rest of the time slice.
        /// </summary>
        private const int PING_DELAY = 0;                // simulated delay of motorcontrollers
        private const int MOTOR_STEP_DURATION = 0;      // simulation timeout of motor movement duration
        /// <summary>
        /// Position units added or subtracted per loop pass in FakeMotor.Goto, which sets how many
        /// passes a move takes before the final snap.
        /// </summary>
        private const int MOTOR_STEP = 200;             // motor step 

        /// <summary>
        /// Moves the shared status block's Position on its own thread; -1 marks a set flag and 0 a
        /// cleared one, matching the device constructor's initial values.
        /// </summary>
        private class FakeMotor
        {
            private static readonly ILog log = LogManager.GetLogger(typeof(FakeMotor));

            /// <summary>
            /// Points into the owning device's block; the device's Dispose stops this motor before
            /// freeing that block.
            /// </summary>
            private unsafe SDRVStatus* status;              // Device Status Parameters
            private int destPos;                            // destination of motor movement
            private int vel;                                // velocity of motor movement - ignored
            private int timeout;                            // timeout of motor movement - ignored
            private short acc;                               // acceleration of motor movement - ignored
            
            private Thread? motorThread = null;
            /// <summary>
            /// Volatile so the loop in Goto, running on the motor thread, sees the value Stop sets
            /// on the calling thread.
            /// </summary>
            private volatile bool abort = false;

            unsafe public FakeMotor(SDRVStatus* status)
            {
                this.status = status;
            }

            /// <summary>
            /// Trace from Position 0 to destPos 1000: step is +200, the loop runs while the gap
            /// exceeds 200, giving 200, 400, 600, 800, then the gap is 200 and the value snaps to
            /// 1000. The done and idle flags are written whether or not the move was aborted.
            /// </summary>
            unsafe private void Goto()
            {
                // Direction is fixed once; when Position already equals destPos the step is
                // negative but the loop never runs.
                int step = (*status).Position < destPos ? MOTOR_STEP : -MOTOR_STEP;
                while (Math.Abs((*status).Position - destPos) > MOTOR_STEP && !abort)
                {
                    Thread.Sleep(MOTOR_STEP_DURATION);
                    (*status).Position += step;
                }
                // After an abort Position stays where the last step left it instead of jumping to
                // destPos.
                if (!abort)
                {
                    Thread.Sleep(PING_DELAY);
                    (*status).Position = destPos;
                }

                (*status).IsTrjDone = -1;
                (*status).InMotion = 0;
                (*status).IsSeqBusy = 0;
            }

            /// <summary>
            /// Only one motor thread may write Position, so a running move is stopped and joined
            /// before the new destination is stored. The busy flags are set before the thread
            /// starts so a caller polling right after Start sees the move in progress.
            /// </summary>
            unsafe public void Start(int destPos, int vel, short acc, int timeout)
            {
                // motorThread is only cleared by Stop, so after a finished move it is still set
                // and Stop just joins the ended thread.
                if (motorThread != null)
                {
                    Stop();
                }

                this.destPos = destPos;
                this.vel = vel;
                this.acc = acc;
                this.timeout = timeout;

                (*status).IsTrjDone = 0;
                (*status).InMotion = -1;
                (*status).IsSeqBusy = -1;

                motorThread = new Thread(Goto);
                motorThread.Start();
            }

            /// <summary>
            /// Raises abort, waits for Goto to leave its loop, then clears abort so the next Start
            /// begins unblocked; with no thread it does nothing.
            /// </summary>
            public void Stop()
            {
                if (motorThread != null)
                {
                    abort = true;
                    motorThread.Join();
                    motorThread = null;
                    abort = false;
                }
            }
        }

        private string type;
        private string name;
        private byte address;
        private IATBus bus;
        private byte outputs;
        unsafe private SDRVStatus* status;
        unsafe private ATBRsp* response;// Device response buffer
        unsafe private byte* responseDAT;// Device raw response - buffer
        /// <summary>
        /// Indexed directly by the caller's parameter index, so indexes outside 0 to 999 throw
        /// IndexOutOfRangeException; all start at 0.
        /// </summary>
        private int[] parameters = new int[1000];
        private FakeMotor motor;
        /// <summary>
        /// Set by Mode and packed into the response STA by ResponsePtr, while Status always reports
        /// Advanced in its copy.
        /// </summary>
        private int mode = (int)SDRVMode.Advanced;

        private bool disposed = false;
        private Random rnd = new Random();

        /// <summary>
        /// AllocHGlobal memory is not zeroed, which is why every status field is assigned below
        /// before the motor can read it.
        /// </summary>
        unsafe public FakeATBPhysicalDevice(string type, string name, byte address, IATBus bus)
        {
            status = (SDRVStatus*)Marshal.AllocHGlobal(Marshal.SizeOf(typeof(SDRVStatus)));
            response = (ATBRsp*)Marshal.AllocHGlobal(Marshal.SizeOf(typeof(ATBRsp)));
            responseDAT = (byte*)Marshal.AllocHGlobal(32);

            this.type = type;
            this.name = name;
            this.address = address;
            this.bus = bus;

            (*status).AlmStatus = 0;
            (*status).DevStatus = 0;
            (*status).InMotion = 0;
            (*status).IsAlarm = 0;
            (*status).IsBusy = 0;
            (*status).IsLimited = 0;
            (*status).IsNegLimited = 0;
            (*status).IsPosLimited = 0;
            (*status).IsSeqBusy = 0;
            (*status).IsSeqIdle = -1;
            (*status).IsSeqRunning = 0;
            (*status).IsSeqSuspended = 0;
            (*status).IsSignaled = 0;
            (*status).IsStalled = 0;
            (*status).IsTriggered = 0;
            (*status).IsTrjDone = -1;
            (*status).Mode = 0;
            (*status).Position = 0;
            (*status).RspDAT = 0;
            (*status).RspTAG = 0;
            (*status).SeqIndex = 0;
            (*status).SeqSize = 0;
            (*status).SeqStatus = 0;
            (*status).TrjStatus = 0;
            outputs = 0;

            // The motor gets the same pointer, so its writes show up in Status, StatusPtr and
            // ResponsePtr.
            motor = new FakeMotor(status);
        }
        #region IATBDevice interface

        public byte Address()
        {
            return address;
        }

        public void Attach(IATBus bus)
        {
        }

        public IATBus Bus()
        {
            return bus;
        }

        public void Debug(int data = 0)
        {
            throw new NotImplementedException();
        }

        public void Detach()
        {
        }

        /// <summary>
        /// pDataIn is not read; the command runs with zero data.
        /// </summary>
        public int Execute(byte command, ref int pDataIn)
        {
            CheckAdress();
            return ExecuteLL(command, 0, 0);
        }

        public int ExecuteLE(byte command, int dataIn, ref int pExtraIn)
        {
            CheckAdress();
            return ExecuteLL(command, dataIn, 0);
        }

        /// <summary>
        /// dataIn and extraIn are not read. RSTSTA stores a fixed tag and two 16-bit values packed
        /// into RspDAT: -100 becomes 0xFF9C in the upper half and -400 becomes 0xFE70 in the lower
        /// half, giving 0xFF9CFE70, which ResponsePtr later copies out. Commands other than RSTSTA
        /// and CLRALM throw NotImplementedException.
        /// </summary>
        unsafe public int ExecuteLL(byte command, int dataIn, int extraIn)
        {
            const byte RSTSTA = 1;
            const byte CLRALM = 9;
            CheckAdress();
            switch (command)
            {
                case RSTSTA:
                    {
                        short rspTAG = 10;
                        short rspDAT1 = -100;
                        short rspDAT2 = -400;
                        (*status).RspTAG = rspTAG;
                        (*status).RspDAT = ((ushort)rspDAT1 << 16) | (ushort)rspDAT2;
                        return 0;
                    }
                case CLRALM:
                    {
                        return 0;
                    }
                default:
                    throw new NotImplementedException();
            }
            
        }

        public int ExecuteSSE(byte command, short dataInL, short dataInH, ref int pExtraIn)
        {
            CheckAdress();
            // dataInL is cast to ushort so its sign does not spill into the upper half: with
            // dataInL = -1 and dataInH = 0 the result is 0x0000FFFF, not -1.
            int dataIn = (dataInH << 16) | (ushort)dataInL;
            return ExecuteLL(command, dataIn, 0);
        }

        public int ExecuteSSL(byte command, short dataInL, short dataInH, int extraIn)
        {
            CheckAdress();
            int dataIn = (dataInH << 16) | (ushort)dataInL;
            return ExecuteLL(command, dataIn, 0);
        }

        public IATBus GetBus()
        {
            throw new NotImplementedException();
        }

        public short GetPar(short index)
        {
            CheckAdress();
            // Values stored by SetPar32 above 32767 or below -32768 come back truncated to their
            // low 16 bits.
            return (short)parameters[index];
        }

        public int GetPar32(short index)
        {
            CheckAdress();
            return parameters[index];
        }

        public IATBDeviceInfo Identify()
        {
            CheckAdress();
            return null;
        }

        public void LoadPars(int flags = 0)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// The timeout is not used; the new mode takes effect at once.
        /// </summary>
        public void Mode(int newMode, int timeout = 250)
        {
            CheckAdress();
            mode = newMode;
        }

        public bool Ping(int timeout = 0)
        {
            CheckAdress();
            // After the address check this always throws; PingEx is the form that succeeds.
            throw new NotSupportedException();
        }

        public void PingEx(int timeout = 0)
        {
            CheckAdress();
            Thread.Sleep(PING_DELAY);
        }

        public int Read(short index)
        {
            CheckAdress();
            int data = 0;
            // Only index 44 returns data, the position scaled by the pool's encoder ratio for this
            // address and truncated to int; every other index reads 0.
            if (index == 44)
            {
                data = (int)(Status().Position * FakeATBPhysicalDevicePool.GetEncoderRatio(address));
            }
            return data;
        }

        public void Reset()
        {
            CheckAdress();
        }

        public ATBRsp Response()
        {
            CheckAdress();
            throw new NotImplementedException();
        }

        /// <summary>
        /// STA sets bit 7, puts the address from bit 8 up and the mode shifted left by one: address
        /// 3 and mode 2 give 128 | 768 | 4 = 900. The caller receives a pointer to this device's
        /// own buffer, which the next call overwrites and Dispose frees.
        /// </summary>
        unsafe public void ResponsePtr(IntPtr ppRsp)
        {
            CheckAdress();
            (*response).STA = (short) (128 | (address << 8 | mode << 1));
            (*response).TAG = (*status).RspTAG;
            (*response).DAT = (*status).RspDAT;
            // ppRsp is taken as the address of a slot that receives an ATBRsp pointer.
            var responsePtr = (ATBRsp**)ppRsp;
            *responsePtr =  this.response;
        }

        public void SavePars(int flags = 0)
        {
            CheckAdress();
        }

        /// <summary>
        /// No address check here, so the address can be set to 0, after which every member that
        /// calls CheckAdress throws.
        /// </summary>
        public void SetAddress(byte address)
        {
            this.address = address;
        }

        public short SetPar(short index, short newValue)
        {
            CheckAdress();
            // The 16-bit value is stored sign-extended, so GetPar32 returns it as a negative int
            // when its top bit is set.
            parameters[index] = newValue;
            return newValue;
        }

        public int SetPar32(short index, int newValue)
        {
            CheckAdress();
            parameters[index] = newValue;
            return  newValue;
        }

        public int Wait(int timeout, int cookie, ref int pData, int interval, IProgressCallback pEvent)
        {
            throw new NotImplementedException();
        }

        public int WaitFlags(int timeout, int flgMask, int flgValue, int cookie, ref int pData)
        {
            throw new NotImplementedException();
        }

        public void WaitSetup(int cookie, int interval, IProgressCallback pEvent)
        {
            throw new NotImplementedException();
        }

        public int Write(short index, int newValue)
        {
            throw new NotImplementedException();
        }
        #endregion

        #region ISDRVDevice interface

        unsafe public IntPtr ReadStatus()
        {
            throw new NotImplementedException();
        }

        unsafe public SDRVStatus Status()
        {
            CheckAdress();
            // Returns a copy, so changes to it do not reach the device. The motor thread may be
            // writing while the copy is taken, so fields can come from different moments.
            SDRVStatus status = (SDRVStatus)Marshal.PtrToStructure((IntPtr)this.status, typeof(SDRVStatus));
            status.Mode = (short)SDRVMode.Advanced;
            return status;
        }

        unsafe public IntPtr StatusPtr()
        {
            // Hands out the live block without an address check; it stays valid only until
            // Dispose.
            return (IntPtr) status;
        }

        public IntPtr UpdateStatusFrom(ref ATBRsp pRsp)
        {
            throw new NotImplementedException();
        }

        public ISDRVDevice Base()
        {
            return this;
        }

        public ISDRVDevice Device()
        {
            return this;
        }
        /// <summary>
        /// Address 0 is rejected by every member that calls this, with a DeviceException naming
        /// this device.
        /// </summary>
        private void CheckAdress()
        {
            if (address == 0)
                throw new DeviceException(this, "address==0");
        }

        /// <summary>
        /// vel, acc and timeout are passed on but the motor only uses the position; the call
        /// returns at once and the move continues on the motor thread.
        /// </summary>
        unsafe public void Goto(int pos, short vel = 0, short acc = 0, int timeout = 0)
        {
            CheckAdress();

            // The limits are inclusive: INTER_POS_MIN is the minimum and INTER_POS_MAX the
            // maximum. Every parameter starts at 0, so only position 0 is accepted until both
            // limits are set.
            if (pos > parameters[(int)SDRVPars.INTER_POS_MAX] || pos < parameters[(int)SDRVPars.INTER_POS_MIN])
                throw new COMException("invalid position", unchecked((int)0x80042727));

            motor.Start(pos, vel, acc, timeout);
        }

        /// <summary>
        /// Zeroes the position without stopping a running move, whose thread keeps stepping from
        /// there toward its destination.
        /// </summary>
        unsafe public void Init(short what)
        {
            CheckAdress();
            (*status).Position = 0;
        }

        public void Step(int Dist, short Vel = 0, short Acc = 0, int Timeout = 0)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Dec and Timeout are not used; the move halts at its last step and the motor thread
        /// clears the busy flags before Stop returns.
        /// </summary>
        public void Stop(short Dec = 0, int Timeout = 0)
        {
            CheckAdress();
            motor.Stop();
        }

        public int Wait(int Timeout)
        {
            throw new NotImplementedException();
        }

        public void start(short Vel, short Acc = 0, int Timeout = 0)
        {
            throw new NotImplementedException();
        }
        #endregion

        #region ISDRVInputOutput interface
        public void ClearCaptures(byte ActClr, byte RevClr)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Reports the output byte as the input state, so bits written by SetOutputs read back
        /// here; the change and capture bytes are always 0. No address check is made.
        /// </summary>
        public void GetInputs(out byte pSta, out byte pChg, out byte pAct, out byte pRev)
        {
            pSta = outputs;
            pChg = 0;
            pAct = 0;
            pRev = 0;
        }

        /// <summary>
        /// Always reports status 4 with no changes or captures and does not apply OutSet or OutClr
        /// to the outputs.
        /// </summary>
        public short Refresh(byte OutSet, byte OutClr, byte ActClr, byte RevClr, out byte pSta, out byte pChg, out byte pAct, out byte pRev)
        {
            pSta = 4;
            pChg = 0;
            pAct = 0;    // no captures
            pRev = 0;
            return 0;
        }

        public void SetOutputs(byte outSet, byte outClr)
        {
            CheckAdress();
            // Clear is applied before set, so a bit in both masks ends up set: outputs 0110 with
            // outClr 0010 and outSet 0011 gives 0100 then 0111.
            outputs = (byte)(outputs & ~outClr | outSet);
        }
        #endregion

        #region SDRVSequence interface
        public int Add(short opcode, short opflags, ref short pPars, string source = "0")
        {
            throw new NotImplementedException();
        }

        public int AddSource(string source = "0")
        {
            throw new NotImplementedException();
        }

        public void Append(ISDRVSequence pSeq)
        {
            throw new NotImplementedException();
        }

        public void Clear()
        {
            throw new NotImplementedException();
        }

        public ISDRVSequence Clone()
        {
            throw new NotImplementedException();
        }

        public void Copy(ISDRVSequence pSeq)
        {
            throw new NotImplementedException();
        }

        public int Count()
        {
            throw new NotImplementedException();
        }

        public int Delete(int Index)
        {
            throw new NotImplementedException();
        }

        public void Get(int Index, out short pOpcode, out short pOpflags, out short pPars, out string pSource)
        {
            throw new NotImplementedException();
        }

        public int Insert(int Index, short opcode, short opflags, ref short pPars, string source = "0")
        {
            throw new NotImplementedException();
        }

        public int Set(int Index, short opcode, short opflags, ref short pPars, string source = "0")
        {
            throw new NotImplementedException();
        }

        public void Add(short opcode, short opflags, ref short pPars, short options)
        {
            throw new NotImplementedException();
        }

        public void Add0(short opcode, short opflags, short options)
        {
            throw new NotImplementedException();
        }

        public void Add2(short opcode, short opflags, short par0, short par1, short options)
        {            
            throw new NotImplementedException();
        }

        public void Add6(short opcode, short opflags, short par0, short par1, short par2, short par3, short par4, short par5, short options)
        {
            throw new NotImplementedException();
        }

        public void AddX2(short opcode1, short opflags1, ref short pPars1, short opcode2, short opflags2, ref short pPars2, short options)
        {
            throw new NotImplementedException();
        }

        public void Clear(short options)
        {
            throw new NotImplementedException();
        }

        public void Load(int Id, short options)
        {
            throw new NotImplementedException();
        }

        public ISDRVSequence New()
        {
            throw new NotImplementedException();
        }

        public void Restart(short options)
        {
            throw new NotImplementedException();
        }

        public void Resume()
        {
            throw new NotImplementedException();
        }

        public void Run(ISDRVSequence pSeq)
        {
            throw new NotImplementedException();
        }

        public void Suspend()
        {
            throw new NotImplementedException();
        }
        #endregion


        // Protected implementation of Dispose pattern.
        protected virtual unsafe void Dispose(bool disposing)
        {
            // A second Dispose returns here, so buffers are never freed twice.
            if (disposed)
                return;
            if (disposing)
            {
                // The motor thread writes the status block, so it is stopped before the block is freed.
                motor.Stop();
                // Each pointer is zeroed after FreeHGlobal so no freed address stays in a field.
                if((nint)status!=IntPtr.Zero)
                {
                    Marshal.FreeHGlobal((nint)status);
                    status = (SDRVStatus*)IntPtr.Zero;
                }
                if ((nint)response != IntPtr.Zero)
                {
                    Marshal.FreeHGlobal((nint)response);
                    response = (ATBRsp*)IntPtr.Zero;
                }
                if((nint)responseDAT!=IntPtr.Zero)
                {
                    Marshal.FreeHGlobal((nint)responseDAT);
                    responseDAT = (byte*)IntPtr.Zero;
                }
            }

            // Called with disposing false, only the flag is set and the unmanaged buffers stay
            // allocated.
            disposed = true;
        }

        public void Dispose()
        {
            Dispose(true);
            // Resources are already released, so finalization is suppressed.
            GC.SuppressFinalize(this);
        }

        
    }
}
