// INewQuote, OnOpenQuote (FormNewQuote hosts the new-quote control the configuration names and sets it up through
// this; DefaultNewQuote, DefaultNewQuoteNoLoading and NewQuoteContactDriven implement it; 009's Form1 reads
// chkDeletedCanceled).
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.INewQuote
{
    /// <summary>The user asked to open (or import) these quotes from the new-quote control.</summary>
    public delegate void OnOpenQuote(QuoteArchiveBaseList quotes, bool importQuote, bool useQuoteCache, bool importQuoteInfoOnly);

    /// <summary>A control that starts a new quote: the host gives it the session's objects and reads back the quote.</summary>
    public interface INewQuote
    {
        event OnOpenQuote OpenQuote;

        ZALDETIA.ApplicationObject.clsApplicationObject AppObject { set; }
        ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration AppConfig { set; }
        ZALDETIA.ApplicationPrefs.ApplicationPrefs ApplicationPreferences { get; set; }
        ZALDETIA.IDataAccess.IDataAccess DataAccess { set; }
        ZALDETIA.User.clsUser User { set; }
        Guid UserID { set; }
        AProgrammingPoints ProgrammingPoints { set; }
        Icon icon { set; }
        bool Manufacturer { set; }
        string RemoteDBConnection { set; }
        bool LoadInitialList { set; }
        bool LockProjectAndQuote { set; }
        bool CanAddClient { set; }
        bool CopyQuote { set; }
        ArrayList Projects { set; }
        NameGUIDList Clients { set; }
        clsQuotation Quote { get; set; }
        clsQuotation ParentQuote { get; set; }
        string ProjectName { get; set; }
        string QuoteName { get; set; }
        Guid ClientID { get; set; }
        bool SkipUserDialog { get; }
        bool UseLatestPK { get; }
        Button DefaultButton { get; }
        CheckBox chkDeletedCanceled { get; }
        Size IdealSize { get; }
    }
}
