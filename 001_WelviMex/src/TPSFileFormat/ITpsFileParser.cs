/*
 * Parses TPS file bytes from a source definition into an RtPlan.
 */
using WelviMex.BObjects;
using WelviMex.TPS;

namespace WelviMex.TPSFileFormat
{
	public interface ITpsFileParser
	{
		RtPlan Parse(byte[] fileContent, TpsSourceDefinition source);
	}
}
