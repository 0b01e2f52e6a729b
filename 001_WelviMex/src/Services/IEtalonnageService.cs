/*
 * Calibrates an axis against measured positions, returning a two-dimensional double table. The
 * automatic run and its validation run both take nbPas and a progress delegate. The manual run is
 * a sequence of Start, Prepare, Next or Previous, and End calls around PositionIndex,
 * PositionCount, PositionConsigne and a settable PositionMesure.
 */
using WelviMex.Hardware;

namespace WelviMex.Services
{
	public interface IEtalonnageService
	{
		void ParkCalibrationDevice();
		double ProcessMax { get; set; }
		double ProcessMin { get; set; }
		double ProcessValue { get; set; }
		double[,] Etalonnage(ILaserHead laserHead, int nbPas, ProcessProgressDelegate avancement);
		double[,] ValidationEtalonnage(ILaserHead laserHead, int nbPas, ProcessProgressDelegate avancement);
		double[,] GetInterpolationCurve(ILaserHead laserHead);
		bool GotoAxisCalStartPos(ILaserHead laserHead, ProcessProgressDelegate avancement);



		int PositionCount { get; }
		int PositionIndex { get; }
		double PositionConsigne { get; }
		double PositionMesure { get; set; }
		/// <summary>
		/// nbPoints is given here, and EndEtalonnageManuel returns the resulting table.
		/// </summary>
		void StartEtalonnageManuel(ILaserHead laserHead, int nbPoints);
		double[,] EndEtalonnageManuel(ILaserHead laserHead);
		void NextEtalonnageManuel(ILaserHead laserHead);
		void PreviousEtalonnageManuel(ILaserHead laserHead);
		void PrepareEtalonnageManuel(ILaserHead laserHead);

	}
}
