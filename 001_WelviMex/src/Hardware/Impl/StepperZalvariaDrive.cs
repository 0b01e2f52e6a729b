/*
 * SmartDrive stepper that changes only the expected drive identifier and keeps all saving, homing
 * and mode behaviour.
 */
namespace WelviMex.Hardware.Impl
{
    internal class StepperZalvariaDrive : StepperSmartDrive
    {
        private const short PidZalvariaDrive = 17220;

        public StepperZalvariaDrive(int ad, int smax) : base(ad, smax) {}

        public new static Stepper CreateInstance(int ad, int smax) => new StepperZalvariaDrive(ad, smax);

        protected override short ExpectedPid => PidZalvariaDrive;

    }
}
