/*
 * Parses raw TPS file bytes from a given source into an RtPlan.
 */
using WelviMex.BObjects;
using WelviMex.TPS;

namespace WelviMex.Services
{
	public interface ITpsService
	{
		RtPlan ParseFichierTps(byte[] contenuFichier, TpsSourceDefinition source);
	}
}
