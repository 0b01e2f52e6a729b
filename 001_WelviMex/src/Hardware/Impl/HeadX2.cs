/*
 * Runs a SmartDrive rail head whose encoder count is used directly as X. Its move has two phases:
 * a first move that aims short of the target, then repeated 95% corrections until the error falls
 * inside a 7-unit dead band. Without a calibration file, the head is recentred at X 0 whenever
 * calibration targets are set.
 */
using System;
using WelviMex.BObjects;
using WelviMex.Services;
using MidaTra.Exceptions;
using ATBLib;

// Control class for a head having a "mouvement XM"
namespace WelviMex.Hardware.Impl
{
    /// <summary>
    /// Class Tete
    /// </summary>
    internal class HeadX2 : HeadSmartDrive
    {
        private const double XRailTolerance = 0.2; // 2 steps roughly
        private const int XEncoderBacklash = 30; // steps
        private const int XRailDeadSteps = 7;

        #region - Constructeur -

        public HeadX2(int pId, int pTilt, int pRot, string name)
            : base(pId, pTilt, pRot, name)
        {
            // With XScale equal to EchCodeur (≈66.67), moves convert X units to rail steps by
            // TranslationScale/XScale ≈ 1.9685.
            EchCodeur = 1000D / 15;
            XScale = EchCodeur;
        }

        #endregion

        /// <summary>
        /// A HardwareException is logged and swallowed, so HitSystem.GoToCalibration still moves
        /// the other heads.
        /// </summary>
        public override void SetAllAxisTargetToCalibration()
        {
            try
            {
                base.SetAllAxisTargetToCalibration();
                if (!ServiceFactory.Instance.GetCalibrationService().CalibrationFileFound)
                {
                    // à défaut de fichier de calibration, on recentre systématiquement en X
                    SetTranslationAxisTarget(0);
                }
            }
            catch (HardwareException ex)
            {
                Log.ErrorFormat("{0}: Erreur lors de l'initialisation de la calibration {1}: {2}", TypeTete, RailAdr, ex.Message);
            }
        }

        /// <summary>
        /// Uses the same 7-unit dead band as IsAtPosition: an error of −6 counts as arrived, −7
        /// does not.
        /// </summary>
        protected override bool arrived()
        {
            return (deplErreur < 0 ? -deplErreur : deplErreur) < XRailDeadSteps;
        }

        /// <summary>
        /// Aims 90 units short, e.g. deplErreur 200 gives 110·1.9685 ≈ 216.5, rounded half away
        /// from zero to 217 steps. Exactly 90 gives 0, so one step in the error's sign is forced.
        /// Errors below 90 produce a move in the opposite direction.
        /// </summary>
        protected override void firstmotorcommand()
        {
            double dx = (deplErreur - 90) * TranslationScale / XScale;
            int d = (int)(dx + (dx >= 0 ? .5 : -.5));
            if (d == 0)
                d = Math.Sign(deplErreur);
            TranslationStepper.GoToNoWaitRelative(d, GetRailXVelocity());
        }

        /// <summary>
        /// Each correction covers 95% of the error, e.g. 10 → 10·1.9685·0.95 ≈ 18.7 → 19 steps; a
        /// result that rounds to 0 becomes one step toward the target.
        /// </summary>
        protected override bool motorcommand()
        {
            double dx = ((deplErreur) * TranslationScale / XScale)*.95;
            int d = (int)(dx + (dx >= 0 ? .5 : -.5));
            if (d == 0)
                d = Math.Sign(deplErreur);
            return TranslationStepper.GoToNoWaitRelative( d, GetRailXVelocity());
        }

        public override bool SurveilleAxeX()
        {
            return true;
        }

        public override bool IsAtPosition(int xsteps)
        {
            return (Math.Abs(XFromEncoderRounded - (xsteps)) < XRailDeadSteps );
        }
    }
}
