/*
 * Covers calibration for the laser heads: loading and saving, aligning one head on phantom cells,
 * lighting those cells, and exposing each head's current list of calibrations.
 */
using System.Collections.Generic;
using WelviMex.BObjects;
using WelviMex.Hardware;

namespace WelviMex.Services
{
	public interface ICalibrationService
	{
		bool disableUserInteraction { get; set; }
		void ChargementCalibration();
		/// <summary>
		/// Saving takes the whole collection of system heads at once.
		/// </summary>
		bool EnregistreCalibration(ICollection<ILaserHead> listTeteSysteme);
		bool CalibrationFileFound { get; }
		/// <summary>
		/// Returns a Calibration for one head and one colour byte, reporting through the progress
		/// delegate.
		/// </summary>
		Calibration AlignCellulesFantome(ILaserHead laserHead, IList<PhantomConfig> cyConfigList, byte couleur, CalibrationProgressDelegate progress, bool pCoarse);
		bool PingFantome();
		void SetupSysteme();
		void LightPhantomCells(ILaserHead laserHead, IList<PhantomConfig> cyConfigList);
		IDictionary<ILaserHead, IList<Calibration>> GetCurrentCalibrationsMap();
	}
}
