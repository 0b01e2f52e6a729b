/*
 * Two kinds of TPS source: file system or FTP.
 */
namespace WelviMex.Services
{
	public enum TPSSourceTypeEnum
	{
		FileSystem,
		FTP
	}
}
