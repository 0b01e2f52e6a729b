/*
 * Quality-control reporting builds calibration and movement-history reports as strings for a hit
 * system, and logs each movement with its set, actual and origin positions.
 */
using System.Collections.Generic;
using WelviMex.BObjects;
using WelviMex.Hardware;

namespace WelviMex.Services
{
	public interface IControleQualiteService
	{
		SystemUser SystemUserCourant { get; set; }
		/// <summary>
		/// previousCalibrations has the same map type that
		/// ICalibrationService.GetCurrentCalibrationsMap returns.
		/// </summary>
		string GenererRapportCalibration(IHitSystem hitSystem, IDictionary<ILaserHead, IList<Calibration>> previousCalibrations, bool fSmart);
		void addMovementQALog(string patientfullname, Position posSet, Position posActual, Position laserOrg);
		string GenererRapportHistoriqueDeplacement(IHitSystem hitSystem);
	}
}
