/*
 * Stepper variant with no parameter save and no mode switch; its encoder value is the status
 * position.
 */
using ATBLib;

namespace WelviMex.Hardware.Impl
{
    internal class StepperLightDrive : Stepper
    {
        private const short PidLightDrive = 17729;

        public StepperLightDrive(int ad, int smax) : base(ad, smax) {}

        public static new Stepper CreateInstance(int ad, int smax) => new StepperLightDrive(ad, smax);

        internal override void SavePars()
        {
            // Only resets the flag; no save command reaches the device.
            SaveParametersNeeded = false;
        }

        /// <summary>
        /// Homing is needed on an alarm, a limit hit, or a status position equal to 65535.
        /// </summary>
        internal override bool IsHomingNeeded()
        {
            ReadDevice();
            SDRVStatus sdrvStatus = Device.Status();
            return sdrvStatus.IsAlarm != 0 || sdrvStatus.IsLimited != 0 || sdrvStatus.Position == ushort.MaxValue;
        }

        internal override int ReadEncoder() => Position;

        internal override void SetMode(ATBLib.SDRVMode mode)
        {
            /* Nothing to do, just a dummy for compatibility */
        }

        protected override short ExpectedPid => PidLightDrive;
    }
}
