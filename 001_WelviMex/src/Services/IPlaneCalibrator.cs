/*
 * Runs a plane calibration and checks it as int-keyed double values.
 */
using System.Collections.Generic;

namespace WelviMex.Services
{
	public interface IPlaneCalibrator
	{
		bool disableUserInteraction { get; set; }
		Calibration Run();

		IDictionary<int, double> Check(bool useTranslation);
	}
}
