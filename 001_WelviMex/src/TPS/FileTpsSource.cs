/*
 * Serves TPS files from a local directory named in the source definition. GetFileList reports the
 * directory's files, by default only those whose archive attribute is set. RetrieveFile clears
 * that attribute before reading, so a fetched file drops out of later default listings. I/O errors
 * from either method are logged and rethrown as TpsException.
 */
using System;
using System.Collections.Generic;
using System.IO;
using WelviMex.Properties;
using log4net;

namespace WelviMex.TPS
{
    public class FileTpsSource : BaseTpsSource
    {
        private static readonly ILog log = LogManager.GetLogger(typeof(FileTpsSource));

        public FileTpsSource(TpsSourceDefinition sourceDefinition)
            : base(sourceDefinition)
        {
            // A directory source must have a name and may not carry server, port or credential
            // settings; either violation throws ConfigurationException.
            if (string.IsNullOrEmpty(sourceDefinition.SourceName))
            {
                throw new ConfigurationException(Messages.Exception_TpsConfigName);
            }
            if (!string.IsNullOrEmpty(sourceDefinition.ServerName) ||
                sourceDefinition.ServerPort != 0 ||
                !string.IsNullOrEmpty(sourceDefinition.Username) ||
                !string.IsNullOrEmpty(sourceDefinition.Password))
            {
                throw new ConfigurationException(string.Format(Messages.Exception_TpsConfig, sourceDefinition.SourceName));
            }
        }

        public override IList<TpsFileInfo> GetFileList(bool allfiles)
        {
            try
            {
                DirectoryInfo di = new DirectoryInfo(SourceDefinition.Directory);
                // Only files directly in the directory are listed; subdirectories and their
                // contents are not.
                FileInfo[] fi = di.GetFiles();

                IList<TpsFileInfo> result = new List<TpsFileInfo>();
                foreach (FileInfo info in fi)
                {
                    TpsFileInfo tpsFile = new TpsFileInfo();
                    tpsFile.Filename = info.Name;
                    tpsFile.LastModificationDate = info.LastWriteTime;
                    tpsFile.IsDirectory = false;
                    tpsFile.Size = info.Length;

                    if (allfiles || (info.Attributes & FileAttributes.Archive) != 0)
                    {
                        result.Add(tpsFile);
                    }
                }
                return result;
            }
            catch (IOException ex)
            {
                // Only IOException is wrapped; other failures, such as access denied, propagate as
                // they are.
                log.ErrorFormat("GetFileList: {0}", ex.Message);
                throw new TpsException(string.Format(Messages.Exception_TpsGetFileList, ex.Message), ex);
            }
        }

        public override byte[] RetrieveFile(string filename)
        {
            string path = System.IO.Path.Combine(SourceDefinition.Directory, filename);

            try
            {
                System.IO.FileInfo fi = new System.IO.FileInfo(path);
                // The bit is cleared even if the read below then fails. A failure to clear it is
                // only logged, so the file stays listed and the read still runs.
                fi.Attributes &= ~System.IO.FileAttributes.Archive;
            }
            catch (Exception ex)
            {
                log.ErrorFormat("Resetting archive bit : {0}", ex.Message);
            }

            try
            {
                return System.IO.File.ReadAllBytes(path);
            }
            catch (IOException ex)
            {
                log.ErrorFormat("RetrieveFile: {0}", ex.Message);
                throw new TpsException(string.Format(Messages.Exception_TpsRetrieveFile, filename, ex.Message), ex);
            }
        }
    }
}
