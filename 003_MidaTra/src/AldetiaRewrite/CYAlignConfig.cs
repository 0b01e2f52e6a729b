/*
 * Alignment settings: a channel and a sign-reversal flag for each cell index, the moving-average
 * window length, and the centering tolerance.
 */
namespace MidaTra.AldetiaRewrite
{
    public struct CYAlignConfig
    {
        public int Channel1;

        public int Channel2;

        public short ReversedSensor1;

        public short ReversedSensor2;

        public int FilterStrength;

        public int NbScanPoints;

        public int TargetRadius;
    }
}
