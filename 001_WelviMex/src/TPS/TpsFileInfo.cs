/*
 * Plain record for one listed file: name, directory flag, modification time, byte size.
 */
namespace WelviMex.TPS
{
    public class TpsFileInfo
    {
        public bool IsDirectory { get; set; }
        public string Filename { get; set; }
        public System.DateTime LastModificationDate { get; set; }
        public long Size { get; set; }
    }
}
