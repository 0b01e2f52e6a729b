/*
 * Stepper variant that saves parameters to the drive, adds limit and current settings, and tracks
 * homing per instance. WaitMechanicalHome must follow StartSearchingMechanicalHome, so that homing
 * counts as done and the normal velocity comes back.
 */
using System;
using System.Threading;
using ATBLib;
using WelviMex.Properties;
using MidaTra;

namespace WelviMex.Hardware.Impl
{
    internal class StepperSmartDrive : Stepper
    {
        private const int SMARTDRIVE_RDT_DELAY = 250;

        private const int X_RAILX_HOMING_SPEED_SLOW = 50;

        private const short PidSmartDrive = 0;

        private bool _homingDone;

        internal StepperSmartDrive(int ad, int smax) : base(ad, smax) {}

        internal static new Stepper CreateInstance(int ad, int smax) => new StepperSmartDrive(ad, smax);

        /// <summary>
        /// Saves only after a parameter changed, then pauses 250 ms unless the fake bus library is
        /// in use.
        /// </summary>
        internal override void SavePars()
        {
            if (SaveParametersNeeded)
            {
                Device.SavePars(0);
                SaveParametersNeeded = false;
                if (!GlobalConfiguration.Instance.UseAtbLibFake)
                    Thread.Sleep(SMARTDRIVE_RDT_DELAY);
            }
        }

        internal void Init(short velMax, int posOffset, int curIdle, int curRun, short curMax, short curAcc)
        {
            Init(velMax, posOffset, curIdle, curRun);

            SetPar16(SDRVPars.PARAM_LIMIT_POS, 300);
            SetPar16(SDRVPars.PARAM_LIMIT_NEG, 300);
            SetPar16(SDRVPars.PARAM_CUR_MAX, curMax);
            SetPar16(SDRVPars.PARAM_CUR_ACC, curAcc);
            SetPar16(SDRVPars.PARAM_UNIT_VEL, 0);

            // Sets the 4096 bit of the trajectory flags if it is clear, keeping the other bits,
            // then saves all parameters at once.
            var parTrjFlags = GetPar(SDRVPars.PARAM_TRJ_FLAGS);
            if ((parTrjFlags & 4096) == 0)
            {
                parTrjFlags |= 4096;
                SetPar16(SDRVPars.PARAM_TRJ_FLAGS, parTrjFlags);
                SaveParametersNeeded = true;
            }
            SavePars();
        }

        /// <summary>
        /// Always true until this instance has finished one homing; after that, true whenever the
        /// drive is not in Advanced mode.
        /// </summary>
        internal override bool IsHomingNeeded()
        {
            if (!_homingDone)
                return true;
            ReadDevice();
            return Mode != SDRVMode.Advanced;
        }

        internal override void StartSearchingMechanicalHome(bool force)
        {
            if (force || IsHomingNeeded())
            {
                // Homing runs at the slow speed. When not forced, the base call checks
                // IsHomingNeeded again.
                SetPar16(SDRVPars.STD_VEL_MAX, X_RAILX_HOMING_SPEED_SLOW);
                base.StartSearchingMechanicalHome(force);
            }
        }

        internal override void WaitMechanicalHome()
        {
            WaitDone();
            _homingDone = true;
            // Restores the configured rail velocity after the slow homing speed.
            SetPar16(SDRVPars.STD_VEL_MAX, GlobalConfiguration.Instance.RailVelocity);
        }

        internal override void SetMode(SDRVMode mode)
        {
            try
            {
                Device.Mode((int)mode, SMARTDRIVE_RDT_DELAY);
            }
            catch (Exception e) { HandleException(e); }
        }

        internal override int ReadEncoder() => Device.Read(44);

        protected override short ExpectedPid => PidSmartDrive;

    }
}
