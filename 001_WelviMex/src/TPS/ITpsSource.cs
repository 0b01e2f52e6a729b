/*
 * A named TPS source that lists its files and returns a file's bytes by name.
 */
using System.Collections.Generic;

namespace WelviMex.TPS
{
	public interface ITpsSource
	{
		TpsSourceDefinition SourceDefinition { get; }
		IList<TpsFileInfo> GetFileList(bool allfiles);
		byte[] RetrieveFile(string filename);
		string Name { get; }
	}
}
