using System;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Object to be passed to the IplBeforeQuoteSave programming point function
    /// </summary>
    public class BeforeQuoteSaveParameter : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Quote Tabs
        /// </summary>
        public QuoteTabs? QuoteTab { get; set; }

        /// <summary>
        /// bool flag to indicate quote to be saved on server automatically after this programming point.
        /// </summary>
        public bool SaveToServerAutomatically
        {
            get;
            set;
        }

        /// <summary>
        /// No tab and no automatic server save unless set later.
        /// </summary>
        public BeforeQuoteSaveParameter(clsQuotation quote, clsApplicationObject appObject)
            : base(appObject, quote)
        {
            // Null means no tab is named.
            QuoteTab = null;
            SaveToServerAutomatically = false;
        }

        /// <summary>
        /// Used to determine whether quote should be re-opend after save for an external user.
        /// </summary>
        public bool ReOpenQuoteAfterSaveForExternalUser { get; set; }
        
        /// <summary>
        /// Used to determine whether save any changes to server confirmation prompt should be displayed or not during re-open quote.
        /// </summary>
        public bool PromptForLoadFromServerDuringReOpenQuoteAfterSaveForExternalUser { get; set; }
        
        /// <summary>
        /// Used to determine where Save is being called from
        /// </summary>
        public QuoteSaveContext QuoteSaveContext { get; set; }
    }
}
