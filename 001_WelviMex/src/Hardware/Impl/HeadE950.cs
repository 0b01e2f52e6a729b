/*
 * Non-mobile Zalvaria-drive head without tilt or rotation: calibration calls return empty
 * calibrations and the laser always reads 0, while X and the encoder setup are those of
 * HeadZalvariaDrive.
 */
using WelviMex.BObjects;
using MidaTra.Exceptions;
using ATBLib;

namespace WelviMex.Hardware.Impl
{
    // extended head configuration without any internal head, using the X axis forsticking frames
    // the target is accessed via DX13
    internal class HeadE950 : HeadZalvariaDrive
    {
        public HeadE950(int pId, int pTilt, int pRot, string name)
            : base(pId, pTilt, pRot, name)
        {}

        protected override bool hasTiltAndRotation { get { return false; } }

        public override bool IsMobile
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Left empty, so GoToCalibration has no target to set for this head; RunControl skips it
        /// anyway because IsMobile is false.
        /// </summary>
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

        public override byte LaserActif
        {
            get
            {
                return 0;
            }
        }
    }
}
