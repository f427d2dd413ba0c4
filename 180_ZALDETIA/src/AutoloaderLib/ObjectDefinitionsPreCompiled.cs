using System;
using System.Linq;
using System.Windows.Forms;

namespace ZALDETIA.AutoloaderLib
{
    #region public vars
    public struct ApplicationObj
    {
        public ApplicationTypes AppType;
        public string VersionNumber;
    }

    public enum BaseCampReturnCodes
    {
        BadUserNameOrPassword = 0,      //0
        NetworkProblems = 1,            //1
        InvalidSessionID = 2,           //2
        BadUserID = 3,                  //3
        Success = 4,                    //4
        SystemClosed = 5,               //5
        UserLocked = 6,                 //6
        SystemError = 7,                //7
        QuoteExpired = 8,               //8
        QuoteInvalid = 9,               //9
        ServerError = 10,               //10
        DataConcurrencyError = 11,      //11
        DBNull = 12,                    //12
        AccessServerDatabaseError = 13, //13
        InvalidDirectory = 14,          //14
        InvalidFile = 15,               //15
        QuoteLocked = 16,               //16 Used by DocuTrac
        UserNotFound = 17,              //17 Used by DocuTrac
        Canceled = 18,                  //18 Used by DocuTrac
        SupportIssue = 19,              //19 Used by DocuTrac
        SuccessButPasswordAboutToExpire = 20, //20
        PasswordExpired = 21,           //21
        DataNotFoundInDatabase = 22,    //22
        NotFinished = 23,               //23- Used by DocuTrac
        InvalidUserForApplication = 24,  //24- Used by websites not applications
        InvalidAuthenticationKey = 25,   //25 - Used by QuoteLink
        InactiveUser = 26,  //26 - Used by Autoloader
        QuoteHasBeenArchived = 27 //27 - Used by Autoloader
    }

    public enum ConfiguratorTypes
    {
        ErrorCode = -1, //exposed in Autoloader screen components

        WindowAndDoor = 0, //0 exposed in Autoloader screen components

        NonConfigPart = 1,

        Housing = 2,    //2

        CustomLineItem = 3, //exposed in Autoloader screen components

        NoConfigurator = 4, //exposed in Autoloader screen components

        SKU = 5, //5

        Die = 6,

        NonConfigPartCustom = 7, //exposed in Autoloader screen components

        Catalog = 8,

        NCPCatalog = 9, //exposed in Autoloader screen components

        CancellationFee = 10,

        ManualLineType = 11,

        ValueAdd = 12,

        Part = 13,

        ServiceOrder = 14,

        CustomImport = 15
    }

    public enum ConfiguratorAction
    {
        None,
        New,
        Edit,
        UpdateVersion
    }

    public struct ConfiguratorStruct
    {
        public Guid ConfiguratorID;             //00
        public Guid ConfiguratorVersionID;             //00
        public string ConfiguratorName;        //01
        public bool ConfiguratorUpdate;        //02
        public int ConfiguratorVersion;         //03
        public int ConfiguratorNewVersion;      //04
        public bool PKUpdate;                   //05
        public int PKVersion;                   //06
        public int PKNewVersion;                //07 this is produced as a calculation from the server update processing phase during its update folder processing phase in order to produce IncrementalUpdates and update the SQLToAccess SqlCes
        public string WorkingPath;              //08
        public ConfiguratorAction Action;       //09 - the updated version of all the rest... if it is ZERO then this is a brand new install
        public string SecondaryConfiguratorName;
        public string SecondaryClassName;
    }
    #endregion
}
