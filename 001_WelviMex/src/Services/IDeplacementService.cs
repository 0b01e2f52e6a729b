/*
 * Moves the laser heads to a Position, with or without a Patient and an optional wait callback,
 * and reads current, minimum and maximum positions per axis or per head.
 */
using System.Collections.Generic;
using WelviMex.BObjects;
using WelviMex.Hardware;

namespace WelviMex.Services
{
	public interface IDeplacementService
	{
		int AxisNotOnLine { get; }
		void Deplacement(Patient patient, Position position, WaitingCallbackDelegate callback = null);
		void Deplacement(Position position, WaitingCallbackDelegate callback = null);

		double getCurrentPosition(ILaserHead laserHead);
		double getCurrentPosition(AxeEnum axe);
		double getMinPosition(AxeEnum axe);
		double getMaxPosition(AxeEnum axe);
		IList<ILaserHead> GetTetes(IHitSystem systemZalvaria, string referentiel, AxeEnum axe);
		/// <summary>
		/// A laser origin can be set from a hit system, reset, or read back as text.
		/// </summary>
		void SetLaserOrigin(IHitSystem systemZalvaria);
		void ResetLaserOrigin();
		string GetLaserOrigin(IHitSystem systemZalvaria);
	}
}
