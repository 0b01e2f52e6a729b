/*
 * Exposes the shared phantom configuration and file paths, loads it by name or default index, and
 * saves it.
 */
namespace WelviMex.Services
{
	public interface IConfigurationService
	{
		PhantomCommonConfig PhantomCommonConfig { get; }
		string ConfigFilePath { get; }
		string TpsDirectFile { get; }

		void LoadPhantomConfiguration(string spfName);
		void LoadDefaultPhantomConfiguration(int whichOne);
		void ChargementConfigurationFantome();
		void SauvegardeConfigurationFantome();
	}
}
