/*
 * Records which line item a window set belongs to as a pair of Guids and keeps such pairs in a
 * plain list with no lookup helper. The window set is keyed by Guid here, while WindowUnit and
 * BomInstructionDataList hold WindowSetID as an int, so the two cannot be compared directly.
 */
using System;

namespace WeltaRia.LineItemOptions
{
    /***********************************************/
    /* Class for storing window set line item mappings
    /***********************************************/
    public class WindowSetLineItem
    {
        #region Private Data
        private Guid m_gWindowSetID = System.Guid.Empty;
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

        public Guid WindowSetID
        {
            get
            {
                return m_gWindowSetID;
            }
            set
            {
                m_gWindowSetID = value;
            }
        }
        #endregion
    }

    /***********************************************/
    /* Collection class for storing window set-line item
    /* mappings
    /***********************************************/
    public class WindowSetLineItemList : System.Collections.Generic.List<WindowSetLineItem>
    {
    }
}
