/*
 * Eagerly created singleton that maps a definition's SourceType to an implementation: FileSystem
 * gives FileTpsSource and FTP gives FtpTpsSource, whose constructor may throw
 * ConfigurationException.
 */
using System;


namespace WelviMex.TPS
{
    public class TpsSourceFactory
    {
        static TpsSourceFactory _instance = new TpsSourceFactory();
        private TpsSourceFactory()
        {            
        }

        public static TpsSourceFactory Instance
        {
            get
            {
                return _instance;
            }
        }

        public ITpsSource CreateTpsSource(TpsSourceDefinition definition)
        {
            ITpsSource source;
            switch (definition.SourceType)
            {
                case Services.TPSSourceTypeEnum.FileSystem:
                    source = new FileTpsSource(definition);
                    break;
                case Services.TPSSourceTypeEnum.FTP:
                     source = new FtpTpsSource(definition);
                    break;
                default:
                    // Any other source type fails here, so a new enum value needs its own case.
                    throw new ArgumentException();
            }

            return source;
        }
    }
}
