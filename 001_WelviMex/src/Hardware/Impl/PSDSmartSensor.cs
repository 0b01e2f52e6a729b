/*
 * Scales the reading by 3/1024 to x and returns 0.545x + 0.0428x³, so 1024 gives x = 3 and about
 * 2.79; the reading is linear while valid and under 1023.
 */
using System;

namespace WelviMex.Hardware.Impl
{
    public class PSDSmartSensor : SmartSensor
    {
        private static readonly double[] LinearizationCoefficients = { 0.545, 0.0428 };

        public PSDSmartSensor(int[] chans, bool[] revs, int fs)
          : base(chans, revs, fs)
        {
        }

        public override double metric(int n) =>
            LinearizationCoefficients[0] * (value(n) * 3.0 / 1024.0) +
            LinearizationCoefficients[1] * Math.Pow(value(n) * 3.0 / 1024.0, 3.0);

        public override bool InLinearRange(int n) => valid(n) && value(n) < 1023;
    }
}
