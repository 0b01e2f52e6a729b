/*
 * Two archive categories, used by the archiving service to pick a directory.
 */
namespace WelviMex.Services
{
	public enum ArchiveType
	{
		Calibration,
		Deplacement
	}
}
