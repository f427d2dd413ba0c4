/*
 * Records which line item a window belongs to as a pair of Guids and keeps such pairs in a plain
 * list. Unlike MullLineItemList, WindowLineItemList has no lookup method or default, so callers
 * search it themselves.
 */
using System;

namespace WeltaRia.LineItemOptions
{
    /***********************************************/
    /* Class for storing window line item mappings
    /***********************************************/
    public class WindowLineItem
    {
        #region Private Data
        /// <summary>
        /// Both IDs start as Guid.Empty, so an unfilled pair is indistinguishable from one
        /// deliberately set to empty IDs.
        /// </summary>
        private Guid m_gLineItemID = System.Guid.Empty;
        private Guid m_gWindowID = System.Guid.Empty;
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

        public Guid WindowID
        {
            get
            {
                return m_gWindowID;
            }
            set
            {
                m_gWindowID = value;
            }
        }
        #endregion
    }

    /***********************************************/
    /* Collection class for storing window-line item
    /* mappings
    /***********************************************/
    public class WindowLineItemList : System.Collections.Generic.List<WindowLineItem>
    {
    }
}
