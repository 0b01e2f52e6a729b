/*
 * Maps an archive category to a directory path string, through two separate lookups.
 */
namespace WelviMex.Services
{
	public interface IArchivageService
	{
		string GetCQRep(ArchiveType typeArchive);
		string GetQADirectory(ArchiveType typeArchive);
	}
}
