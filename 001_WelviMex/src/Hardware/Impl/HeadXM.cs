/*
 * Controls a non-mobile XM head on a LightDrive stepper with no encoder: X is the stepper's own
 * position relative to mid-travel, and moves send the error straight to the stepper as steps.
 * Because IsMobile is false and Park does nothing, HitSystem's RunControl, MoveTo and Shutdown
 * leave it alone, and InitialisationAxesIEC61217 excludes it from the axis lists.
 */
using WelviMex.BObjects;
using MidaTra.Exceptions;
using ATBLib;
using System.Windows.Forms;

// Control class for a head having a "mouvement XM"
namespace WelviMex.Hardware.Impl
{
    /// <summary>
    /// Class Tete
    /// </summary>
    internal class HeadXM : Head
    {
        /// <summary>
        /// Passed as the velocity of every move and returned by GetRailXVelocity; InitialVelocity
        /// and OriginOffset go only to Init.
        /// </summary>
        const int Velocity = 0;
        const int InitialVelocity = 100;
        const int OriginOffset = 20;

        #region - Constructeur -

        public HeadXM(int pId, int pTilt, int pRot, string name)
            : base(pId, pTilt, pRot, name)
        {
            // TranslationScale, EchCodeur and XScale are all 400, so any conversion between them
            // is 1:1.
            TranslationScale = 400D; // empirical value
            EchCodeur = 400D;
            XScale = TranslationScale; // pas codeur et XScale sont ici des valeurs arbitraires
            RailMaxPasBruts = 8000;
            xCurIdle = 0; // no idle current
            xCurRun = 22000;
        }

        protected override void CreateTranslationStepper()
        {
            TranslationStepper = StepperLightDrive.CreateInstance(RailAdr, RailMaxPasBruts);
        }

        #endregion

        public override bool IsMobile
        {
            get { return false; }
        }

        /// <summary>
        /// Empty, since XFromEncoder reads the stepper position and needs no encoder origin.
        /// </summary>
        public override void InitEncoder()
        {
        }

        protected override void InitXMotor()
        {
            TranslationStepper.Init(InitialVelocity, OriginOffset, xCurIdle, xCurRun);
        }

        protected override void firstmotorcommand()
        {
            motorcommand();
        }

        protected override bool motorcommand()
        {
            // deplErreur goes unscaled as a relative step count, in the same units as
            // XFromEncoder.
            return TranslationStepper.GoToNoWaitRelative(deplErreur, Velocity);
        }

        protected override RunState getFinalState()
        {
            return RunState.Idle;
        }

        protected override short GetRailXVelocity()
        {
            return Velocity;
        }

        public override void Park()
        {
            return;
        }

        public override bool SurveilleAxeX()
        {
            return true;
        }

        public override double XFromEncoder
        {
            get
            {
                return (TranslationStepper.ReadPosition() - TranslationStepper.MiddleOfRange);
            }
        }

        public override bool IsAtPosition(int xsteps)
        {
            return XFromEncoderRounded == (xsteps);
        }

        /// <summary>
        /// Tilt is inverted only when the head is mounted head-to-tail and X is not inverted.
        /// </summary>
        public override bool InvertedTilt => HeadToTail && !InvertedX;
    }
}
