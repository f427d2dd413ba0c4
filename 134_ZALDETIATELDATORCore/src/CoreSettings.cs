using System;
using System.ComponentModel;

namespace ZALDETIA.TELDATORCore
{
    /// <summary>
    /// The TELDATOR designer's settings: the Paradigm+ database its models are kept in, and where the
    /// generated TELDATOR script goes (the database, a local file or both). The designer edits them in
    /// its CoreSettingsControl; CurrentSystemSettings is the set in use.
    /// </summary>
    public class CoreSettings : INotifyPropertyChanged
    {
        public static CoreSettings CurrentSystemSettings = new CoreSettings();

        private string sParadigmPlusDatabaseConnectionString = "";
        private string sLocalTELDATORScriptFilePath = "";
        private bool bImportScriptToDatabase = false;
        private bool bImportScriptToLocalFile = false;

        public string ParadigmPlusDatabaseConnectionString
        {
            get { return sParadigmPlusDatabaseConnectionString; }
            set { if (sParadigmPlusDatabaseConnectionString != value) { sParadigmPlusDatabaseConnectionString = value; OnPropertyChanged("ParadigmPlusDatabaseConnectionString"); } }
        }

        public string LocalTELDATORScriptFilePath
        {
            get { return sLocalTELDATORScriptFilePath; }
            set { if (sLocalTELDATORScriptFilePath != value) { sLocalTELDATORScriptFilePath = value; OnPropertyChanged("LocalTELDATORScriptFilePath"); } }
        }

        public bool ImportScriptToDatabase
        {
            get { return bImportScriptToDatabase; }
            set { if (bImportScriptToDatabase != value) { bImportScriptToDatabase = value; OnPropertyChanged("ImportScriptToDatabase"); } }
        }

        public bool ImportScriptToLocalFile
        {
            get { return bImportScriptToLocalFile; }
            set { if (bImportScriptToLocalFile != value) { bImportScriptToLocalFile = value; OnPropertyChanged("ImportScriptToLocalFile"); } }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(string PropertyName)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
        }
    }
}
