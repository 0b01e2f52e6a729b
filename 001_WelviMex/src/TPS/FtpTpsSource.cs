/*
 * Lists and downloads files from one FTP directory described by a TpsSourceDefinition. The
 * constructor validates the definition and fixes the base URI, and CreateFtpRequest builds every
 * request from it, choosing credentials and transfer mode. GetFileList sends a detailed LIST,
 * splits the text reply into lines and passes them to GetList. GetList guesses a Unix or Windows
 * layout, measures each line's column widths from its end, cuts the line with Split and parses
 * size, date and name. Only plain files whose names don't start with a dot are returned, and
 * failures reach callers as TpsException.
 */
using System;
using System.Net;
using System.Text.RegularExpressions;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Text;

namespace WelviMex.TPS
{
	public class FtpTpsSource : BaseTpsSource
	{
        static readonly log4net.ILog log = log4net.LogManager.GetLogger(typeof(FtpTpsSource));
        static readonly string FTP_URI_FORMAT = "ftp://{0}:{1}/{2}";

        /// <summary>
        /// Unknown means no record matched either layout, and GetList then returns an empty array.
        /// </summary>
        internal enum FileListStyle
        {
            UnixStyle,
            WindowsStyle,
            Unknown
        }

        /// <summary>
        /// Flags is set only from Unix records whose prefix column has at least ten characters.
        /// </summary>
        internal struct FileStruct
        {
            public string Flags;
            public string Owner;
            public string Group;
            public bool IsDirectory;
            public DateTime LastModifiedTime;
            public string Name;
            public long Size;
        }

        /// <summary>
        /// Base URI for every request; file requests append "/" and the filename.
        /// </summary>
        string ftpUri;

        /// <summary>
        /// Throws ConfigurationException when the name is empty, or when the server name is empty
        /// or the port is 0, before the directory is touched.
        /// </summary>
        public FtpTpsSource(TpsSourceDefinition sourceDefinition)
            : base(sourceDefinition)
        {
            if (string.IsNullOrEmpty(sourceDefinition.SourceName))
            {
                throw new ConfigurationException(Properties.Messages.Exception_TpsConfigName);
            }

            if (string.IsNullOrEmpty(sourceDefinition.ServerName) || sourceDefinition.ServerPort == 0 )
            {
                throw new ConfigurationException(string.Format(Properties.Messages.Exception_TpsConfig, sourceDefinition.SourceName));
            }

            // Writes the normalized path back into the caller's definition, so later readers of
            // Directory see it without leading slashes and with a trailing one.
            sourceDefinition.Directory = NormalizeDirectoryPath(sourceDefinition.Directory);

            ftpUri = string.Format(FTP_URI_FORMAT, sourceDefinition.ServerName, sourceDefinition.ServerPort, sourceDefinition.Directory);
        }

        public override IList<TpsFileInfo> GetFileList(bool allfiles)
        {
            try
            {
                FtpWebRequest ftpListDetailsRequest = CreateFtpRequest(WebRequestMethods.Ftp.ListDirectoryDetails);
                string res = GetFtpTextResponse(ftpListDetailsRequest);
                log.Debug("Ftp.ListDirectoryDetails : " + res);

                IList<TpsFileInfo> fileList = new List<TpsFileInfo>();
                // Splitting only on '\n' leaves a '\r' on CRLF replies and a final empty element
                // after a trailing newline; GetList trims each record and discards empty ones.
                string[] files = res.Split('\n');
                log.DebugFormat("Received {0} file entrie(s)", files.Length);
                foreach (FileStruct fstr in GetList(files))
                {
                    TpsFileInfo file = new TpsFileInfo();
                    file.Filename = fstr.Name;
                    file.IsDirectory = fstr.IsDirectory;
                    file.LastModificationDate = fstr.LastModifiedTime;
                    file.Size = fstr.Size;

                    fileList.Add(file);
                }

                return fileList;
            }
            catch (Exception ex)
            {
                // Any failure in the request, the read or the parsing is logged and rethrown as
                // TpsException with the original as inner exception.
                log.Error(ex);
                throw new TpsException(string.Format(Properties.Messages.Exception_TpsGetFileList, ex.Message), ex);
            }
        }

        /// <summary>
        /// Downloads in binary mode with keep-alive off and returns the whole body as an exactly
        /// sized array; errors become TpsException naming the file.
        /// </summary>
        public override byte[] RetrieveFile(string filename)
        {
            try
            {
                FtpWebRequest ftprequest = CreateFtpRequest(filename, WebRequestMethods.Ftp.DownloadFile);
                FtpWebResponse ftpresponse = (FtpWebResponse)ftprequest.GetResponse();
                byte[] res = ReadStreamToEnd(ftpresponse.GetResponseStream());
                log.DebugFormat("Received {0} byte(s)", res.Length);
                return res;
            }
            catch (Exception ex)
            {
                log.Error(ex);
                throw new TpsException(string.Format(Properties.Messages.Exception_TpsRetrieveFile, filename, ex.Message), ex);
            }
        }

        /// <summary>
        /// Decodes as ASCII, so any byte above 127, as in a non-ASCII file name, becomes '?'. The
        /// using declarations dispose reader and response at method end; the Close calls only do it
        /// earlier.
        /// </summary>
        string GetFtpTextResponse(FtpWebRequest ftp)
        {
            using FtpWebResponse response = (FtpWebResponse)ftp.GetResponse();
            Stream responseStream = response.GetResponseStream();
            using StreamReader reader = new StreamReader(responseStream, Encoding.ASCII);

            string res = reader.ReadToEnd();

            reader.Close();
            response.Close();

            return res;
        }

        /// <summary>
        /// Each read yields at most 4096 bytes and capacity starts at 4096, so one doubling always
        /// makes room. Example: reads of 4096, 4096 and 100 bytes grow capacity to 8192, then
        /// 16384, and the final resize trims it to 8292.
        /// </summary>
        byte[] ReadStreamToEnd(Stream stream)
        {
            int initialPos = 0;
            int blocksize = 4096;
            byte[] dataBuffer = new byte [blocksize];
            using(stream) 
            {
                byte[] rdata = new byte[4096];              
                int bytesRead;
                while( ( bytesRead = stream.Read(rdata, 0, rdata.Length) ) > 0)
                {
                    // Strictly greater: exactly filling the buffer does not grow it.
                    if (initialPos + bytesRead > blocksize)
                    {
                        blocksize *= 2;
                        Array.Resize(ref dataBuffer, blocksize);
                    }

                    Array.Copy(rdata, 0, dataBuffer, initialPos, bytesRead);
                    initialPos += bytesRead;
                }
            }
            // Shrinks to the bytes actually read; an empty stream gives a zero-length array.
            Array.Resize(ref dataBuffer, initialPos);

            return dataBuffer;
        }

        FtpWebRequest CreateFtpRequest(string command)
        {
            return CreateFtpRequest(null, command);
        }

        FtpWebRequest CreateFtpRequest(string filename, string command)
        {
            string fullFtpUri;
            if (!string.IsNullOrEmpty(filename))
            {
                fullFtpUri = ftpUri + "/" + filename;
            }
            else
            {
                fullFtpUri = ftpUri;
            }
            
            FtpWebRequest ftp = (FtpWebRequest)WebRequest.Create(fullFtpUri);
            // Username and password give full credentials, a username alone is sent with a null
            // password, and without a username no credentials are assigned.
            if (!string.IsNullOrEmpty(SourceDefinition.Username) && !string.IsNullOrEmpty(SourceDefinition.Password))
            {
                ftp.Credentials = new NetworkCredential(SourceDefinition.Username, SourceDefinition.Password);
            }
            else if (!string.IsNullOrEmpty(SourceDefinition.Username) && string.IsNullOrEmpty(SourceDefinition.Password))
            {
                ftp.Credentials = new NetworkCredential(SourceDefinition.Username, (string)null);
            }

            ftp.Method = command;

            // Downloads use binary mode so bytes arrive unaltered and close the connection after;
            // every other command, such as the listing, uses ASCII mode and keeps it alive.
            if (command == WebRequestMethods.Ftp.DownloadFile)
            {
                ftp.UseBinary = true;
                ftp.KeepAlive = false;
            }
            else
            {
                ftp.UseBinary = false;
                ftp.KeepAlive = true;
            }

            return ftp;
        }

        /// <summary>
        /// Skips empty entries, returns the next non-empty one and leaves fieldId just past it;
        /// returns null once the array is exhausted.
        /// </summary>
        string GetNextField(string[] fields, ref int fieldId)
        {
            while(fieldId < fields.Length && string.IsNullOrEmpty(fields[fieldId]))
            {
                ++fieldId;
            }

            if (fieldId < fields.Length)
            {
                return fields[fieldId++];
            }
            else
            {
                return null;
            }

        }

        /// <summary>
        /// Joins every entry from fieldId on with single spaces and trims, without advancing
        /// fieldId.
        /// </summary>
        string GetNextFields(string[] fields, ref int fieldId)
        {
            return string.Join(" ", fields.Skip(fieldId)).Trim();
        }

        /// <summary>
        /// The style of the whole listing comes from the first line that matches a known layout;
        /// each line is re-checked and skipped with a warning when empty or of another style.
        /// Widths are measured per record, so lines may be aligned differently.
        /// </summary>
        internal FileStruct[] GetList(string[] detailsRecords)
        {
            List<FileStruct> fileStructs = new List<FileStruct>();

            FileListStyle fileStyle = GuessFileListStyle(detailsRecords);
            if (fileStyle != FileListStyle.Unknown)
            {
                int[] offsets = null;
                if (detailsRecords.Length > 0)
                {
                    for (int i = 0; i < detailsRecords.Length; i++)
                    {
                        string record = detailsRecords[i].Trim();
                        if (!string.IsNullOrEmpty(record) && GuessFileDetailsStyle(record) == fileStyle)
                        {
                            try
                            {
                                FileStruct fileStruct = new FileStruct();
                                fileStruct.Name = "..";

                                switch (fileStyle)
                                {
                                    case FileListStyle.UnixStyle:
                                        offsets = GuessFieldsSizeFromUnixStyleRecord(record);
                                        fileStruct = ParseFileStructFromUnixStyleRecord(record, offsets);
                                        break;
                                    case FileListStyle.WindowsStyle:
                                        offsets = GuessFieldsSizeFromWindowsStyleRecord(record);
                                        fileStruct = ParseFileStructFromWindowsStyleRecord(record, offsets);
                                        break;
                                }

                                // Directories and names starting with '.', such as "..", are left
                                // out.
                                if (!fileStruct.IsDirectory && !fileStruct.Name.StartsWith("."))
                                {
                                    fileStructs.Add(fileStruct);
                                }
                            }
                            catch (TpsException ex)
                            {
                                // A record the width guessers cannot match is only logged; other
                                // exception types leave GetList and reach GetFileList's handler.
                                log.WarnFormat("FTP GetList: {0} on {1}", ex.Message, record);
                            }
                        }
                        else
                        {
                            log.WarnFormat("FTP GetList: discarded line: {0}", record);
                        }
                    }
                }
            }
            else
            {
                log.WarnFormat("FTP GetList: unknown list format for {0}", detailsRecords);
            }

            return fileStructs.ToArray();
        }

        /// <summary>
        /// Judges a line by its start only; the length checks keep Substring from throwing on short
        /// lines.
        /// </summary>
        FileListStyle GuessFileDetailsStyle(string line)
        {           
            // UNIX LIST line format
            // -rw-r--r--   1 user     group      3225168 Jun 06 22:59 DD17376_CPA.tps
            if ((line.Length > 10 && Regex.IsMatch(line.Substring(0, 10), "(-|d)(-|\\w)(-|\\w)(-|\\w)(-|\\w)(-|\\w)(-|\\w)(-|\\w)(-|\\w)(-|\\w)")))
            {
                return FileListStyle.UnixStyle;
            }
            // Windows LIST line format
            // 03-07-18  01:04PM       <DIR>          CUT Files
            if ((line.Length > 8 && Regex.IsMatch(line.Substring(0, 8), "[0-9][0-9]-[0-9][0-9]-[0-9][0-9]")))
            {
                return FileListStyle.WindowsStyle;
            }
            // Windows NLST line format
            // 06/02/2019 08:13         4827632 Export 5227 2019-06-02 08-13-19.tps
            if ((line.Length > 10 && Regex.IsMatch(line.Substring(0, 10), "[0-9][0-9]/[0-9][0-9]/[0-9][0-9][0-9][0-9]")))
            {
                return FileListStyle.WindowsStyle;
            }
            else
            {
                return FileListStyle.Unknown;
            }
        }

        /// <summary>
        /// First recognized line wins, so leading lines of no known layout, such as a "total"
        /// header, are passed over.
        /// </summary>
        internal FileListStyle GuessFileListStyle(string[] recordList)
        {
            foreach (string s in recordList)
            {
                FileListStyle style = GuessFileDetailsStyle(s);
                if (style != FileListStyle.Unknown)
                {
                    return style;
                }
            }

            return FileListStyle.Unknown;
        }

        /// <summary>
        /// Returns the widths of the date, time and size columns, measured from the end of the
        /// line. Example: "03-07-18  01:04PM   123 a.tps" gives widths 10, 7 and the size text up
        /// to the name. The name is all that follows the size column, spaces included.
        /// </summary>
        internal int[] GuessFieldsSizeFromWindowsStyleRecord(string firstLine)
        {
            int len = firstLine.Length;
            // The name is everything after the third run of whitespace, so names with spaces stay
            // whole. A <DIR> line has no digits right before its name, so sizeMatch fails and
            // GetList skips the line.
            var filenameMatch = Regex.Match(firstLine, @"(?<=^\S+\s+\S+\s+\S+\s+)\S.*$");
            var sizeMatch = Regex.Match(firstLine.Substring(0, len - filenameMatch.Length), "(\\d+\\s*)$");
            var dateMatch = Regex.Match(firstLine, @"^\d{2}[-/]\d{2}[-/]\d{2}(\d{2})? *");
            var timeMatch = Regex.Match(firstLine.Substring(dateMatch.Length), @"^\d{2}:\d{2}(AM|PM)?");
            if (filenameMatch.Success && sizeMatch.Success && dateMatch.Success && timeMatch.Success)
            {
                // Third width is everything between time and name; for the summary example it is
                // 29 - 5 - 10 - 7 = 7, covering "   123 ".
                return new int[] { dateMatch.Length, timeMatch.Length, len - filenameMatch.Length - dateMatch.Length - timeMatch.Length };
            }
            else
            {
                throw new TpsException("Unable to recognize file list output");
            }
        }

        /// <summary>
        /// Returns the widths of the prefix (flags, links, owner, group), size and date columns,
        /// working backwards from the name, which is all that follows the date, spaces included. The
        /// date is "Mon dd hh:mm" or "Mon dd yyyy".
        /// </summary>
        internal int[] GuessFieldsSizeFromUnixStyleRecord(string firstLine)
        {
            int len = firstLine.Length;
            // The lookbehind anchors the name after a digit, a month token, a one- or two-digit
            // day and a year or hh:mm, so names with spaces stay whole.
            var filenameMatch = Regex.Match(firstLine, @"(?<=\d\s+[A-Za-z]\S*\s+\d{1,2}\s+(\d{4}|\d{1,2}:\d{2})\s+)\S.*$");
            // Date, then size, are peeled off the remaining prefix from its end, each width
            // including its trailing spaces.
            var dateMatch = Regex.Match(firstLine.Substring(0, len - filenameMatch.Length), @"(\S+\s+\d+\s+\d+(:\d+)?\s*)$");
            var sizeMatch = Regex.Match(firstLine.Substring(0, len - filenameMatch.Length - dateMatch.Length), @"(\d+\s*)$");
            if (filenameMatch.Success && dateMatch.Success && sizeMatch.Success)
            {
                // Prefix width is what remains: a 40-character line with a 5-character name,
                // 13-character date and 3-character size gives 19, 3 and 13.
                return new int[] { len - filenameMatch.Length - dateMatch.Length - sizeMatch.Length, sizeMatch.Length, dateMatch.Length };
            }
            else
            {
                throw new TpsException("Unable to recognize file list output :" + firstLine);
            }
        }


        internal FileStruct ParseFileStructFromWindowsStyleRecord(string detailsRecord, int[] fieldsSize)
        {
            string[] fields = Split(detailsRecord, fieldsSize);
            FileStruct result = new FileStruct();

            // An angle-bracket token in the size column marks a directory; date and size then keep
            // default values.
            if (Regex.IsMatch(fields[2],"<.*>"))
            {
                result.IsDirectory = true;
            }
            else
            {
                result.IsDirectory = false;
                // Failed parses are ignored, leaving DateTime.MinValue and a size of 0.
                DateTime.TryParse(fields[0] + " " + fields[1], out result.LastModifiedTime);
                // Compatibility normalization and removing spaces turn padded text such as "   123
                // " into "123".
                long.TryParse(fields[2].Normalize(NormalizationForm.FormKC).Replace(" ", string.Empty), out result.Size);
            }

            result.Name = fields[3];
            return result;
        }

        /// <summary>
        /// Cuts consecutive columns of the given widths and puts the remainder in one extra last
        /// slot. A column that would reach the line's end stays null and does not advance the
        /// position.
        /// </summary>
        private string[] Split(string detailsRecord, int[] fieldsSize)
        {
            string[] fields = new string[fieldsSize.Length + 1];
            int nextField = 0;
            for (int i = 0; i < fieldsSize.Length; ++i)
            {
                if (nextField + fieldsSize[i] < detailsRecord.Length)
                {
                    fields[i] = detailsRecord.Substring(nextField, fieldsSize[i]);
                    nextField += fieldsSize[i];
                }
            }
            fields[fields.Length - 1] = detailsRecord.Substring(nextField);
            return fields;

        }

        internal FileStruct ParseFileStructFromUnixStyleRecord(string detailsRecord, int[] fieldsSize)
        {
            string[] fields = Split(detailsRecord, fieldsSize);
   
            FileStruct result = new FileStruct();

            // Flags are the first ten characters of the prefix, and a leading 'd' marks a
            // directory; a shorter prefix leaves both unset.
            if (!string.IsNullOrEmpty(fields[0]) && fields[0].Length >= 10)
            {
                result.Flags = fields[0].Substring(0, 10);
                result.IsDirectory = !string.IsNullOrEmpty(result.Flags) && result.Flags.Length >= 1 && result.Flags[0] == 'd';
            }

            string sizeStr = fields[1];
            if (!string.IsNullOrEmpty(sizeStr))
            {
                // Default integer styles accept the column's trailing spaces; on failure Size is
                // 0.
                long.TryParse(sizeStr, out result.Size);
            }

            if (!string.IsNullOrEmpty(fields[2]))
            {
                string[] timeParts = fields[2].Split(" ".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);

                string month = timeParts[0];
                string day = timeParts[1];
                string yearOrTime = timeParts[2];

                if (!string.IsNullOrEmpty(month) && !string.IsNullOrEmpty(day) && !string.IsNullOrEmpty(yearOrTime))
                {
                    // A time instead of a year means the current year is assumed and the time is
                    // added to that day's midnight; a year gives midnight of that date.
                    if (yearOrTime.Contains(":"))
                    {
                        TimeSpan relativeTime;
                        if (DateTime.TryParse(string.Format("{0} {1} {2}", month, day,DateTime.Now.Year), out result.LastModifiedTime) && TimeSpan.TryParse(yearOrTime, out relativeTime))
                        {
                            result.LastModifiedTime = result.LastModifiedTime.Add(relativeTime);
                        }
                    }
                    else
                    {
                        DateTime.TryParse(string.Format("{0} {1} {2}", month, day, yearOrTime), out result.LastModifiedTime);
                    }
                }
            }


            result.Name = fields[3];

            return result;
        }

        /// <summary>
        /// Strips every leading slash and ensures one trailing slash: "//in/tps" becomes "in/tps/"
        /// and an empty path becomes "/". A null path throws NullReferenceException.
        /// </summary>
        internal string NormalizeDirectoryPath(string path)
        {
            while(path.StartsWith("/"))
            {  
                path = path.Remove(0,1);
            }

            if (!path.EndsWith("/"))
            {
                path += "/";
            }

            return path;
        }

    }
}
