/*
 * Drives one stepper controller on the bus. It writes parameters only when they differ, clamps
 * absolute and relative moves to 0..MaxSteps, and polls until the motor stops. A cache flag
 * records that the last status read showed the motor idle. While the flag is set, ReadDevice skips
 * the ping and WaitDone returns at once; commands and errors clear it. Errors pass through
 * HandleException, which logs, raises FailureEvent and rethrows. Subclasses supply saving, mode
 * setting, the homing check, encoder reading and the expected identifier.
 */
using System;
using System.Reflection;
using ATBLib;
using WelviMex.Properties;
using MidaTra;
using MidaTra.Exceptions;
using System.Windows.Forms;

namespace WelviMex.Hardware.Impl
{
    internal abstract class Stepper : IStepper
    {
        public enum FailureReason
        {
            Offline,
            Error,
            TimeoutOnAction,
        }

        protected static readonly log4net.ILog Log = log4net.LogManager.GetLogger(typeof(Stepper));

        private const int PingInterDelay = 100;

        internal byte Address { get; }

        protected readonly IZalvariaDevice Device;

        protected int MaxSteps;

        protected bool SaveParametersNeeded;

        /// <summary>
        /// Cache du status du device normalement valide .
        /// Hypothèse : le status du device reste valide tant qu'on lui envoi pas un ordre
        /// et que le device ne s'arrête pas de lui même (ex : butée détectée) cad Done passse à true
        /// A l'installation, on n'a pas de cache valide bien sur.
        /// </summary>
        private bool _cacheIsValid;
        
        public event NotifyFailure FailureEvent;

        public delegate void NotifyFailure(Stepper sender, FailureReason reason);

        protected Stepper(int ad, int smax)
        {
            // ad is cast to byte, so only its low 8 bits are kept.
            this.Address = (byte)ad;
            this.MaxSteps = smax;
            this.Device = MidatraModules.Instance.CreateDevice("SmartDRIVE", "Stepper " + this.Address, this.Address);
        }

        /// <summary>
        /// Sets the travel limits 0..MaxSteps and the run parameters, writing each only if it
        /// changed, then refreshes status. Saving is left to SavePars.
        /// </summary>
        internal void Init(short velMax, int posOffset, int curIdle, int curRun)
        {
            SetPar32(SDRVPars.INTER_POS_MAX, MaxSteps);
            SetPar32(SDRVPars.INTER_POS_MIN, 0);
            SetPar16(SDRVPars.STD_VEL_MAX, velMax);
            SetPar32(SDRVPars.PARAM_UNIT_POS, posOffset);
            SetPar16(SDRVPars.PARAM_CUR_IDLE, (short)curIdle);
            SetPar16(SDRVPars.PARAM_CUR_RUN, (short)curRun);

            ReadDevice();
        }

        protected virtual void OnFailure(FailureReason reason) => FailureEvent?.Invoke(this, reason);

        /// <summary>
        /// Every path ends by rethrowing e, so code after a caller's catch block runs only on
        /// success. An unplugged bus raises no event, an offline device raises Offline, and any
        /// other error raises Error.
        /// </summary>
        protected void HandleException(Exception e)
        {
            Log.WarnFormat(" Stepper @{0} exception : {1}", Address, e.Message);
            _cacheIsValid = false;
            switch (e)
            {
                case BusUnpluggedException unp:
                    break;

                case DeviceOfflineException off:
                    OnFailure(FailureReason.Offline);
                    break;

                default:
                    OnFailure(FailureReason.Error);
                    break;
            }
            throw e;
        }

        /// <summary>
        /// Return true if device responds
        /// </summary>
        public bool Ping()
        {
            try
            {
                // A reply makes the cache valid only if the status shows the motor idle; no reply
                // invalidates it. Only TargetInvocationException is caught, and its inner
                // exception is rethrown, so false means simply that the device did not reply.
                if (Device.RawPing(0))
                {
                    if (!_cacheIsValid && Done)
                        _cacheIsValid = true;
                    return  true;
                }
                else
                {
                    if (_cacheIsValid)
                        _cacheIsValid = false;
                }
            } catch (TargetInvocationException e) {
                HandleException(e.InnerException);
            }
            return false;
        }

        /// <summary>
        /// Pings only while the cache is invalid, so repeated calls during an idle period send
        /// nothing on the bus.
        /// </summary>
        public void ReadDevice()
        {
            if (!_cacheIsValid)
            {
                try
                {
                    Device.PingEx(0);
                    if (Done)
                        _cacheIsValid = true;
                }
                catch (Exception e) { HandleException(e); }
            }
        }

        /// <summary>
        /// Idle means no sequence running, the trajectory finished and the drive not busy.
        /// </summary>
        protected bool Done => (Device.Status().IsSeqBusy == 0 && Device.Status().IsTrjDone != 0 && Device.Status().IsBusy == 0);

        /// <summary>
        /// Taken from the last status read without refreshing it; ReadPosition refreshes first.
        /// </summary>
        protected int Position => Device.Status().Position;

        public ATBLib.SDRVMode Mode => (ATBLib.SDRVMode)Device.Status().Mode;

        /// <summary>
        /// Adds steps to the cached Position, which is not refreshed; GoToNoWait clamps the target,
        /// and a false result means the target was out of range.
        /// </summary>
        public bool GoToRelative(int steps, short vel = 0)
        {
            return GoTo(Position + steps, vel);
        }

        /// <summary>
        /// Clamps the target and returns false if it had to: with MaxSteps 1000, a target of 1050
        /// moves to 1000 and returns false. Waits for any earlier move first, then clears the cache
        /// so the next WaitDone polls the device.
        /// </summary>
        public bool GoToNoWait(int steps, short vel = 0)
        {
            var result = true;
            var dest = steps;
            if (dest > MaxSteps)
            {
                dest = MaxSteps;
                result = false;
            }
            if (dest < 0)
            {
                dest = 0;
                result = false;
            }
            WaitDone();
            try
            {
                _cacheIsValid = false;
                Device.Goto(dest, vel);
            }
            catch (Exception e) { HandleException(e); }
            return result;
        }

        /// <summary>
        /// A zero step sends nothing and returns true. Otherwise the refreshed position is used,
        /// and it throws if out of range.
        /// </summary>
        public bool GoToNoWaitRelative(int steps, short vel = 0)
        {
            var result = true;
            if(steps!=0) {
                var newPos = ReadPosition() + steps;
                result = GoToNoWait(newPos, vel);
            }
            return result;
        }

        /// <returns>true if destination is valid</returns>
        public bool GoTo(int steps, short vel = 0)
        {
            var result = GoToNoWait(steps, vel);
            WaitDone();
            return result;
        }

        /// <summary>
        /// The return value is inverted: true means out of range and nothing is sent, false means
        /// the move was issued without waiting.
        /// </summary>
        internal bool TryGotoNowait(int steps)
        {
            if (steps > this.MaxSteps || steps < 0)
                return true;
            this.GoToNoWait(steps);
            return false;
        }

        /// <summary>
        /// Polls roughly every 100 ms until idle: it refreshes status, then spins through the rest
        /// of the interval calling callback, or pumping Windows Forms messages when there is no
        /// callback. A callback that returns true throws InterruptedException. After 45 s it raises
        /// TimeoutOnAction and throws HardwareException.
        /// </summary>
        public void WaitDone(WaitingCallbackDelegate callback = null)
        {
            if (this._cacheIsValid)
                return;
            var start = DateTime.Now;
            do
            {
                var passStart = DateTime.Now;
                if ((passStart - start).TotalMilliseconds > 45000.0)
                {
                    OnFailure(FailureReason.TimeoutOnAction);
                    throw new HardwareException(string.Format(Messages.Exception_LeDevNeRepPas, Address));
                }
                ReadDevice();
                while ((DateTime.Now - passStart).TotalMilliseconds < 100.0)
                {
                    if (callback != null)
                    {
                        if (callback())
                            throw new InterruptedException();
                    }
                    else
                        Application.DoEvents();
                }
            }
            while (!Done);
        }

        /// <summary>
        /// Throws HardwareException when the device reports a position outside 0..MaxSteps.
        /// </summary>
        public int ReadPosition()
        {
            ReadDevice();
            var position = Position;
            if (position < 0 || position > MaxSteps)
                throw new HardwareException(Messages.Exception_PosMotInv);
            return position;
        }

        /// <summary>
        /// Reads first and writes only on a change, setting SaveParametersNeeded for SavePars;
        /// SetPar16 does the same for 16-bit values.
        /// </summary>
        protected void SetPar32(ATBLib.SDRVPars param, int newValue)
        {
            try
            {
                if (Device.GetPar32((short)param) != newValue)
                {
                    Device.SetPar32((short)param, newValue);
                    SaveParametersNeeded = true;
                }
            }
            catch (Exception e) { HandleException(e); }
        }

        internal void SetPar16(ATBLib.SDRVPars param, short newValue)
        {
            try
            {
                if (Device.GetPar((short)param) != newValue)
                {
                    Device.SetPar((short)param, newValue);
                    SaveParametersNeeded = true;
                }
            }
            catch (Exception e) { HandleException(e); }
        }

        internal short GetPar(ATBLib.SDRVPars param)
        {
            short value = 0;
            try
            {
                value = Device.GetPar((short)param);
            }
            catch (Exception e) { HandleException(e); }
            return value;
        }

        internal abstract void SavePars();
        internal abstract void SetMode(SDRVMode mode);
        internal abstract bool IsHomingNeeded();

        /// <summary>
        /// Uses integer division, so MaxSteps 1001 gives 500.
        /// </summary>
        public int MiddleOfRange => MaxSteps / 2;

        internal void SetOutputs(byte setMask, byte clrMask)
        {
            try
            {
                Device.SetOutputs(setMask, clrMask);
            }
            catch (Exception e) { HandleException(e); }
        }

        internal byte GetOutputs()
        {
            byte rstate = 0;
            try
            {
                Device.Refresh(0, 0, 0, 0, out rstate, out _, out _, out _);
            }
            catch (Exception e) { HandleException(e); }
            return rstate;
        }

        internal bool IsMoving()
        {
            ReadDevice();
            return !Done;
        }

        /// <summary>
        /// Does nothing unless forced or homing is needed. The cache is cleared before the start
        /// command so that WaitMechanicalHome actually polls.
        /// </summary>
        internal virtual void StartSearchingMechanicalHome(bool force)
        {
            if (!force && !IsHomingNeeded())
                return;
            try
            {
                Log.InfoFormat("Homing of motor {0}", Address);
                _cacheIsValid = false;
                Device.Init(2);
            }
            catch (Exception e) { HandleException(e); }
        }

        abstract internal int ReadEncoder();

        internal virtual void WaitMechanicalHome()
        {
            WaitDone();
        }

        public bool IsOutOfNegativeRange(int r) => r < 0;

        public bool IsOutOfPositiveRange(int r) => r > MaxSteps;

        /// <summary>
        /// Compares the value of parameter 12 with the subclass's ExpectedPid.
        /// </summary>
        internal bool TestType() => GetPar((ATBLib.SDRVPars)12) == ExpectedPid;

        abstract protected short ExpectedPid { get; }

        public void FillMetrics(ZalvariaDeviceMetrics metrics)
        {
            Device.FillMetrics(metrics);
        }

        /// <summary>
        /// The cache flag is not cleared here, so if it is still valid, WaitDone returns without
        /// polling.
        /// </summary>
        public void Stop()
        {
            try
            {
                Device.Stop(0);
                WaitDone();
            }
            catch (Exception e) { HandleException(e); }
        }

    }
}
