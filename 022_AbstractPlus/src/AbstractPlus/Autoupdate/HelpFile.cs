using System.Collections.Generic;

namespace AbstractPlus.Autoupdate
{
    public class HelpFile
    {
        private string _contextSensitiveHelp;
        private string _localDataDictionary;
        private string _mainHelp;
        private string _NAACCRDataDictionary;
        private string _reportHelp;
        /// <summary>
        /// Name of Context Sensitive file with extension
        /// </summary>
        public string ContextSensitiveHelp
        {
            get
            {
                return this._contextSensitiveHelp;
            }
            set
            {
                this._contextSensitiveHelp = value;
            }
        }
        /// <summary>
        /// Name of Metadata Manager help file with extension
        /// </summary>
        public string LocalDataDictionary
        {
            get
            {
                return this._localDataDictionary;
            }
            set
            {
                this._localDataDictionary = value;
            }
        }
        /// <summary>
        /// Name of Main help file with extension
        /// </summary>
        public string MainHelp
        {
            get
            {
                return this._mainHelp;
            }
            set
            {
                this._mainHelp = value;
            }
        }
        /// <summary>
        /// Name of NAACCR Data Dictionary with extension
        /// </summary>
        public string NAACCRDataDictionary
        {
            get
            {
                return this._NAACCRDataDictionary;
            }
            set
            {
                this._NAACCRDataDictionary = value;
            }
        }
        /// <summary>
        /// Name of Reporting help file with extension
        /// </summary>
        public string ReportHelp
        {
            get
            {
                return this._reportHelp;
            }
            set
            {
                this._reportHelp = value;
            }
        }
    }
}
