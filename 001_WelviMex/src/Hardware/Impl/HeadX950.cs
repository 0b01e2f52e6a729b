using System;
using WelviMex.BObjects;
using WelviMex.Services;
using MidaTra.Exceptions;
using ATBLib;

// Contrôle d'une tête munie du Zalvaria nouveau modèle.
namespace WelviMex.Hardware.Impl
{
    /// <summary>
    /// Class Tete
    /// </summary>
    internal class HeadX950 : HeadZalvariaDrive
    {
        private const int XRounding = 5;


        public HeadX950(int pId, int pTilt, int pRot, string name)
            : base(pId, pTilt, pRot, name)
        {
        }

        public override void SetAllAxisTargetToCalibration()
        {
            try
            {
                base.SetAllAxisTargetToCalibration();
                // Without a calibration file X is forced back to 0.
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

        protected override void firstmotorcommand()
        {
            motorcommand();
        }

        protected override bool motorcommand()
        {
            // The correction comes from the encoder error before the 5-unit snap, which would make
            // it overshoot the window; Math.Round uses banker's rounding, so an exact 2.5 becomes 2.
            int d = (int)(Math.Round(((xTarget - XFromEncoder) * TranslationScale / XScale), 0));
            return TranslationStepper.GoToNoWaitRelative(d, GetRailXVelocity());
        }

        public override bool SurveilleAxeX()
        {
            // Calls runCheck before reporting, unlike the other heads.
            runCheck();
            return true;
        }

        protected override int xround(double xd)
        {
            // Snaps to multiples of 5, for example 12 gives 10 and 13 gives 15; IsAtPosition
            // therefore tolerates about ±2.
            return ((int)Math.Round((xd/ XRounding), 0))* XRounding;
        }
    }
}
