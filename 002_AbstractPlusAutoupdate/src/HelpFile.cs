/*
 * Holds five string settings for help resources (context help, local and NAACCR data dictionaries,
 * main help and report help). Each is a plain get/set over a private field with no checks, so any
 * value, including null, is stored as given.
 */
namespace AbstractPlus.Autoupdate
{
    public class HelpFile
    {
        private string _contextSensitiveHelp;
        private string _localDataDictionary;
        private string _mainHelp;
        private string _NAACCRDataDictionary;
        private string _reportHelp;

        public string ContextSensitiveHelp
        {
            get { return _contextSensitiveHelp; }
            set { _contextSensitiveHelp = value; }
        }

        public string LocalDataDictionary
        {
            get { return _localDataDictionary; }
            set { _localDataDictionary = value; }
        }

        public string MainHelp
        {
            get { return _mainHelp; }
            set { _mainHelp = value; }
        }

        public string NAACCRDataDictionary
        {
            get { return _NAACCRDataDictionary; }
            set { _NAACCRDataDictionary = value; }
        }

        public string ReportHelp
        {
            get { return _reportHelp; }
            set { _reportHelp = value; }
        }
    }
}
