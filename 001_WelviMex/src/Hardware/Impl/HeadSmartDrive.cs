/*
 * Base for rail heads driven by a SmartDrive stepper: it fixes the rail's step scale and range,
 * creates and initializes the stepper, and converts encoder counts to X. InitEncoder waits for the
 * current move to finish and records the origin offset from which XFromEncoder is measured;
 * EchCodeur and XScale come from subclasses.
 */
using WelviMex.BObjects;
using MidaTra.Exceptions;
using ATBLib;

namespace WelviMex.Hardware.Impl
{
    /// <summary>
    /// Class Tete
    /// </summary>
    internal abstract class HeadSmartDrive : Head
    {
        protected HeadSmartDrive(int pId, int pTilt, int pRot, string name)
            : base(pId, pTilt, pRot, name)
        {
            TranslationScale = 131.233595801;  // 0.2 mm
            RailMaxPasBruts = 71000;
        }

        protected override void CreateTranslationStepper()
        {
            TranslationStepper = StepperSmartDrive.CreateInstance(RailAdr, RailMaxPasBruts);
        }

        protected override void InitXMotor()
        {
            // The Init with rail velocity and current limits runs only when the stepper is a
            // StepperSmartDrive; xCurMax and xCurAcc are narrowed to short for it.
            if (TranslationStepper as StepperSmartDrive != null)
                (TranslationStepper as StepperSmartDrive).Init(
                    GlobalConfiguration.Instance.RailVelocity, HomeSwitchOffset, xCurIdle, xCurRun, (short)xCurMax, (short)xCurAcc);
        }

        public override bool IsMobile
        {
            get { return true; }
        }

        public override void InitEncoder()
        {
            TranslationStepper.WaitDone(null);
            // Converts the mid-travel step count into encoder counts, e.g. MiddleOfRange 35500
            // with EchCodeur 200 gives 35500·200/131.2336 ≈ 54101. When XScale equals
            // TranslationScale, X then reads −MiddleOfRange at this point and 0 at mid-travel.
            int cd = (int)((TranslationStepper.MiddleOfRange * EchCodeur) / TranslationScale);
            // This assumes the stepper is at step 0 once WaitDone returns, unlike HeadZalvariaDrive,
            // which corrects with the current position.
            CodeurOffsetOrigine = TranslationStepper.ReadEncoder() + cd;
        }

        public override double XFromEncoder
        {
            get
            {
                // Encoder counts since the origin offset, scaled by XScale/EchCodeur; HeadX2 sets
                // the two equal, so its X is the raw count difference.
                return ((((TranslationStepper.ReadEncoder() - CodeurOffsetOrigine) * XScale) / EchCodeur));
            }
        }

        public override bool IsAtPosition(int xsteps)
        {
            // Requires an exact match on the rounded X; HeadX2 widens this to a dead band.
            return XFromEncoderRounded == (xsteps);
        }

        public override bool SurveilleAxeX()
        {
            return true;
        }

        protected override short GetRailXVelocity()
        {
            return GlobalConfiguration.Instance.RailVelocity;
        }
    }
}
