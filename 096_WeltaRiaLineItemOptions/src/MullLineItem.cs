/*
 * Maps mull Guids to line item Guids and resolves a mull to its line item. GetLineItemID scans the
 * list in order and returns the first matching entry's LineItemID, falling back to
 * DefaultLineItemID when none matches.
 */
using System;
using System.Collections.Generic;

namespace WeltaRia.LineItemOptions
{
    /***********************************************/
    /* Class for storing mull line item mappings
    /***********************************************/
    public class MullLineItem
    {
        #region Private Data
        /// <summary>
        /// Both IDs start as Guid.Empty until assigned.
        /// </summary>
        private Guid m_gMullID = System.Guid.Empty;
        private Guid m_gLineItemID = System.Guid.Empty;
        #endregion

        #region Public Instance Members
        public Guid LineItemID
        {
            get
            {
                return m_gLineItemID;
            }
            set
            {
                m_gLineItemID = value;
            }
        }

        public Guid MullID
        {
            get
            {
                return m_gMullID;
            }
            set
            {
                m_gMullID = value;
            }
        }
        #endregion

    }

    /***********************************************/
    /* Collection class for storing mull-line item
    /* mappings
    /***********************************************/
    public class MullLineItemList : List<MullLineItem>
    {

        // Mull Line ItemOptions
        public Guid DefaultLineItemID { get; set; }

        /// <summary>
        /// Linear search: with duplicate MullIDs the earliest entry wins, and an empty list yields
        /// DefaultLineItemID, which is Guid.Empty unless set.
        /// </summary>
        public Guid GetLineItemID(Guid MullID)
        {
            foreach (MullLineItem item in this)
            {
                if (item.MullID == MullID)
                {
                    return item.LineItemID;
                }
            }
            return DefaultLineItemID;
        }
    }
}
