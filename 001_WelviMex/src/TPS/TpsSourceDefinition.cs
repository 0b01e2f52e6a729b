/*
 * Configuration of one file source, defaulting to file-system type, "MM/DD" dates and Referentiel
 * "XYZ". FtpTpsSource validates name, server and port and rewrites Directory; the parsers read
 * DateFormat's first letter and Referentiel.
 */
namespace WelviMex.TPS
{
    public class TpsSourceDefinition
    {
        public TpsSourceDefinition()
        {
            SourceType = Services.TPSSourceTypeEnum.FileSystem;
            DateFormat = "MM/DD";
            Referentiel = "XYZ";
            
        }
        public string SourceName { get; set; }

        public Services.TPSSourceTypeEnum SourceType { get; set; }

        public string Directory { get; set; }

        public string DateFormat { get; set; }

        public string Referentiel { get; set; }
        public string ServerName { get; set; }
        public int ServerPort { get; set; }
        public string Username { get; set; }
        public string Password { get; set; }
    }
}
