/*
 * Drives a fixed, non-mobile head with no tilt or rotation on the SmartDrive rail setup: it
 * returns empty calibrations, sets no calibration targets, reads its laser as 0 and takes X from
 * the stepper's step count instead of the encoder.
 */
using WelviMex.BObjects;
using MidaTra.Exceptions;
using ATBLib;

namespace WelviMex.Hardware.Impl
{
    // extended head configuration without any internal head, using the X axis forsticking frames
    // the target is accessed via DX13
    internal class HeadE : HeadSmartDrive
    {
        public HeadE(int pId, int pTilt, int pRot, string name)
            : base(pId, pTilt, pRot, name)
        {
            // The base constructor has already set TranslationScale, so XScale equals it here.
            XScale = TranslationScale;
            EchCodeur = 200D;
        }

        protected override bool hasTiltAndRotation { get { return false; } }

        public override bool IsMobile
        {
            get
            {
                return false;
            }
        }

        public override void SetAllAxisTargetToCalibration()
        {
        }

        public override Calibration GetCalibrationCourante()
        {
            return new Calibration();
        }

        public override Calibration GetCalibrationAutreCouleur()
        {
            return new Calibration();
        }

        /// <summary>
        /// Only the getter is overridden, so reads always give 0, whatever HitSystem writes.
        /// </summary>
        public override byte LaserActif
        {
            get
            {
                return 0;
            }
        }

        /// <summary>
        /// X is the step count relative to mid-travel, e.g. position 40000 with MiddleOfRange 35500
        /// gives 4500.
        /// </summary>
        public override double XFromEncoder
        {
            get
            {
                return TranslationStepper.ReadPosition() - TranslationStepper.MiddleOfRange;
            }
        }
    }
}
