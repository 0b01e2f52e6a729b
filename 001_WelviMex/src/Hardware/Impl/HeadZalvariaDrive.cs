/*
 * Base for rail heads on a Zalvaria stepper: it sets the rail scale, travel and motor currents,
 * creates and initializes the stepper, and turns encoder counts into X. Unlike HeadSmartDrive,
 * InitEncoder subtracts the current step position, so the origin holds wherever the stepper
 * stopped. IsAtPosition passes the target through xround, so subclasses such as HeadX950 compare
 * on their own grid.
 */
using WelviMex.BObjects;
using MidaTra.Exceptions;
using ATBLib;

// Contrôle d'une tête munie du Zalvaria nouveau modèle.
namespace WelviMex.Hardware.Impl
{
    /// <summary>
    /// Class Tete
    /// </summary>
    internal class HeadZalvariaDrive : Head
    {
        public HeadZalvariaDrive(int pId, int pTilt, int pRot, string name)
            : base(pId, pTilt, pRot, name)
        {
            TranslationScale = 131.233595801;  // 0.2 mm
            EchCodeur = 200D;// 2000mm = 2m = 4 tours de codeur 
            // With XScale 100 and EchCodeur 200, X advances one unit per two encoder counts.
            XScale = 100D;
            RailMaxPasBruts = 91500;
            xCurIdle = 9830;
            // 0x7fff is the largest short value, 32767.
            xCurRun = 0x7fff;
            xCurMax = 22936;
        }

        protected override void CreateTranslationStepper()
        {
            TranslationStepper = StepperZalvariaDrive.CreateInstance(RailAdr, RailMaxPasBruts);
        }

        protected override void InitXMotor()
        {
            // The initialisation only runs when the stepper really is a StepperZalvariaDrive;
            // otherwise the X motor keeps its previous settings.
            if (TranslationStepper as StepperZalvariaDrive != null)
                (TranslationStepper as StepperZalvariaDrive).Init(
                    GlobalConfiguration.Instance.RailVelocity, HomeSwitchOffset, xCurIdle, xCurRun, (short)xCurMax, (short)xCurAcc);
        }

        public override void InitEncoder()
        {
            TranslationStepper.WaitDone(null);
            int cd = (int)((TranslationStepper.MiddleOfRange * EchCodeur) / TranslationScale);
            int c = TranslationStepper.ReadEncoder();
            int v = TranslationStepper.ReadPosition();
            // Example: encoder 5000 at step 1000 with cd 3000 gives offset 7000, so XFromEncoder
            // reads (5000 − 7000)·100/200 = −1000 right now.
            CodeurOffsetOrigine = (c - v) + cd;
        }

        public override bool SurveilleAxeX()
        {
            return true;
        }

        public override double XFromEncoder
        {
            get
            {
                return ((((TranslationStepper.ReadEncoder() - CodeurOffsetOrigine) * XScale) / EchCodeur));
            }
        }

        public override bool IsMobile
        {
            get { return true; }
        }

        public override bool IsAtPosition(int xsteps)
        {
            // The target goes through the same xround as the reading; in HeadX950 that snaps to
            // multiples of 5, e.g. 1003 → 1005.
            return XFromEncoderRounded == xround(xsteps);
        }

        protected override short GetRailXVelocity()
        {
            return GlobalConfiguration.Instance.RailVelocity;
        }
    }
}
