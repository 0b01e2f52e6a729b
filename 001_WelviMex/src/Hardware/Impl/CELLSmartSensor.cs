/*
 * Scales the signed cell reading by 0.5/1024, so 512 gives 0.25; the reading is linear while valid
 * and under 600.
 */
namespace WelviMex.Hardware.Impl
{
    internal class CELLSmartSensor : SmartSensor
    {
        public CELLSmartSensor(int[] chans, bool[] revs, int fs)
          : base(chans, revs, fs)
        {
        }

        public override double metric(int n) => value(n) * 0.5 / 1024.0;

        public override bool InLinearRange(int n) => valid(n) && value(n) < 600;
    }
}
