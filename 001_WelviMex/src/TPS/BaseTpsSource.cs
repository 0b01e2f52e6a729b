/*
 * Base for sources that list and fetch TPS files; it stores the source definition and exposes its
 * name, leaving listing and retrieval to subclasses.
 */
using log4net;

namespace WelviMex.TPS
{
    public abstract class BaseTpsSource : ITpsSource
    {
        private TpsSourceDefinition sourceDefinition;

        public TpsSourceDefinition SourceDefinition { get => sourceDefinition; set => sourceDefinition = value; }

        public BaseTpsSource(TpsSourceDefinition sourceDefinition)
        {
            this.sourceDefinition = sourceDefinition;
        }

        public string Name
        {
            get
            {
                // A missing definition yields an empty name instead of an exception.
                if (SourceDefinition == null)
                {
                    return string.Empty;
                }
                return SourceDefinition.SourceName;
            }
        }

        public abstract System.Collections.Generic.IList<TpsFileInfo> GetFileList(bool allfiles);

        public abstract byte[] RetrieveFile(string filename);
    }
}
