/*
 * Extends the line-copy parameters with a list and flags a handler can use after a line is copied
 * to a target quote and before it is saved. The constructor uses the five-argument
 * CopyLineItemInfo constructor, so SourceQuote and Quote can be different quotes here.
 */
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class AfterCopyLIToQuoteBeforeSaveInfo : CopyLineItemInfo
    {
        private List<clsLineItemMaster> m_oLinesToChange;
        private bool m_bUpdateQuote;
        private bool m_bAddedCopyLineToTargetQuote;
        /// <summary>
        /// Not set in the constructor, so it starts false like the other flags.
        /// </summary>
        private bool m_bSaveAllLines;

        public AfterCopyLIToQuoteBeforeSaveInfo(clsApplicationObject appObject, clsQuotation sourceQuote, clsQuotation targetQuote, clsLineItemMaster oLIM, clsLineItemMaster oLIMClone)
            : base(appObject, sourceQuote, targetQuote, oLIM, oLIMClone)
        {
            // Created empty here and exposed with a getter only, so handlers add lines to this one
            // list rather than replacing it.
            m_oLinesToChange = new List<clsLineItemMaster>();
            m_bUpdateQuote = false;
            m_bAddedCopyLineToTargetQuote = false;
        }

        public List<clsLineItemMaster> LinesToChange
        {
            get { return m_oLinesToChange; }
        }

        public bool UpdateQuote
        {
            get { return m_bUpdateQuote; }
            set { m_bUpdateQuote = value; }
        }

        public bool AddedCopyLineToTargetQuote
        {
            get { return m_bAddedCopyLineToTargetQuote; }
            set { m_bAddedCopyLineToTargetQuote = value; }
        }

        public bool SaveAllLines
        {
            get { return m_bSaveAllLines; }
            set { m_bSaveAllLines = value; }
        }
        public bool UsingEnhancedDragAndDropCopy { get; set; }
    }
}
