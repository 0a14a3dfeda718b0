/*
 * Wraps one fixed-width record file. The constructor opens the file once to read the first record
 * plus two characters, taking the record type, version text and line terminator from them. It then
 * checks that the file length divides by the record length and that the type is M or A, and
 * reports the result through Status and ErrorMessage rather than throwing. Records are streamed
 * after OpenReader or OpenWrite and closed with CloseRead or CloseWrite.
 */
using System;
using System.IO;


namespace AbstractPlus.NAACCRLayout
{
    public class NaaccrFile
    {
        #region Members
        private StreamReader _reader;
        private StreamWriter _writer;
        /// <summary>
        /// Record width without a terminator, as passed in; RecordLength adds the terminator's
        /// width.
        /// </summary>
        private int _recordlength;
        private FileInfo _fi;
        private String _filepath = "";
        #endregion Members

        #region Constructor
        public NaaccrFile(string FilePath, int recordLength)
        {
            _filepath = FilePath;
            _recordlength = recordLength;
            ReadFileInfo();
            Validate();
        }
        #endregion Constructor

        #region Properties
        public RecordTermitor RecordTerminatorType {get; set; }
        public Boolean Status { get; set; }
        public String ErrorMessage { get; set; }
        public int FileLength { get; set; }
        /// <summary>
        /// Width including the detected terminator. For example, 3339 with CR LF gives 3341, and a
        /// 6682-byte file then holds 2 records.
        /// </summary>
        public int RecordLength { get; set; }
        public char RecordType { get; set; }
        public String Version { get; set; }
        public String FileName { get; set; }
        public String Folder { get; set; }
        public DateTime DateCreated { get; set; }
        public DateTime DateLastUpdated { get; set; }
        /// <summary>
        /// Uses the reader opened by OpenReader, so that call must come first.
        /// </summary>
        public Boolean EOF { get { return this._reader.EndOfStream; } }
        #endregion Properties

        #region Methods
        /// <summary>
        /// Unlike Validate, which sets Status, this throws when the length does not divide evenly.
        /// </summary>
        public int GetNumberOfRecords()
        {
            if (FileLength % RecordLength != 0)
            {
                throw new Exception("File length does not divide by record length with 0 remainder. The file may not be NAACCR format.");
            }
            else
            {
                return FileLength / RecordLength;
            }
        }

        public void OpenReader()
        {
            _reader = new StreamReader(_filepath);
        }
        /// <summary>
        /// With append false the file is overwritten from the start.
        /// </summary>
        public void OpenWrite(Boolean append = false)
        {
            _writer = new StreamWriter(_filepath, append);
        }
        public void CloseRead()
        {
            _reader.Close();
        }
        public void CloseWrite()
        {
            _writer.Close();
        }

        /// <summary>
        /// Reads RecordLength characters, terminator included, as one string, and returns "" at end
        /// of stream. A short last read leaves the unread tail of the buffer as '\0' characters.
        /// </summary>
        public String ReadNextRecord()
        {
            Char[] recordbuffer = new char[this.RecordLength];
            if(!this._reader.EndOfStream)
            {
                this._reader.Read(recordbuffer, 0, this.RecordLength);
                return new String(recordbuffer);
            }
            return "";
            
        }

        public void WriteRecord(String NaaccrBuffer)
        {
            // WriteLine adds the writer's own newline, whatever terminator was detected on read.
            this._writer.WriteLine(NaaccrBuffer);
        }

        private void Validate()
        {
            this.Status = true;
            if (FileLength % RecordLength != 0)
            {
                this.Status = false;
                this.ErrorMessage = "File length does not divide evenly by record length.";
            }
            // When both checks fail, ErrorMessage keeps only this second message.
            if(RecordType != 'M' && RecordType != 'A')
            {
                this.Status = false;
                this.ErrorMessage = "Record Type: " + RecordType + " is not valid.";
            }
        }

        private void ReadFileInfo()
        {
            // The two extra characters leave room to see a CR LF pair right after the first
            // record. If the file is shorter, the unread slots stay '\0' and the terminator is
            // taken as None.
            Char[] recordbuffer = new char[(this._recordlength +2)];

            _fi = new FileInfo(_filepath);
            StreamReader sr = new StreamReader(_filepath);
            try
            {
                sr.Read(recordbuffer, 0, this._recordlength + 2);
            }
            catch(Exception ex)
            {
                this.Status = false;
                this.ErrorMessage = ex.Message;
            }
            finally
            {
                sr.Close();
            }

            this.FileLength = (int)_fi.Length;
            this.RecordType = recordbuffer[0];
            // Version is the three characters at offsets 16 to 18, that is columns 17 to 19.
            this.Version = new String(recordbuffer, 16, 3);
            this.FileName = _fi.Name;
            this.Folder = _fi.DirectoryName;
            this.DateCreated = _fi.CreationTime;
            this.DateLastUpdated = _fi.LastWriteTime;

            // CR LF is tested before a lone CR, since a CR followed by LF would otherwise count as
            // Cr and give a width one short.
            if(recordbuffer[_recordlength] == '\r' && recordbuffer[_recordlength + 1] == '\n')
            {
                RecordTerminatorType = RecordTermitor.CrLf;
                this.RecordLength = _recordlength + 2;
            }
            else if (recordbuffer[_recordlength] == '\r')
            {
                RecordTerminatorType = RecordTermitor.Cr;
                this.RecordLength = _recordlength + 1;
            }
            else if (recordbuffer[_recordlength] == '\n')
            {
                RecordTerminatorType = RecordTermitor.Lf;
                this.RecordLength = _recordlength + 1;
            }
            else
            {
                RecordTerminatorType = RecordTermitor.None;
                this.RecordLength = _recordlength;
            }
        }
        #endregion Methods
    }

    public enum RecordTermitor
    {
        CrLf,
        Cr,
        Lf,
        None
    }
}
