/*
 * Holds the data for one mull: its Guid and number, the numbers of the windows on its top, bottom,
 * left and right, its window set number and ID, integer type and orientation codes, a numeric
 * value, height, width, name, current answer ID, selected option, visual indicator and branded
 * database info. Every member is a plain get/set property with no checks, so callers fill and read
 * instances as they need. MullDataList keeps collections of them, and MullLineItemList maps the
 * mull ID to a line item.
 */
using System;

namespace WeltaRia.LineItemOptions
{
    /***********************************************/
    /* Class for storing mull data
    /***********************************************/
    public class MullData
    {
        #region Private Instance Variables

        /// <summary>
        /// Neighbour window numbers default to zero, so a side that was never assigned reads as 0
        /// and cannot be told apart from a window numbered 0.
        /// </summary>
        private int m_iTopWindowNumber = 0;
        private int m_iBottomWindowNumber = 0;
        private int m_iLeftWindowNumber = 0;
        private int m_iRightWindowNumber = 0;
        private int m_iWindowSetNumber = 0;
        private int m_iWindowSetID = 0;
        /// <summary>
        /// Type and Orientation are bare integer codes; nothing in this class defines or
        /// range-checks their values, and both start at zero.
        /// </summary>
        private int m_iType = 0;
        private int m_iOrientation = 0;
        private double m_dValue = 0.0;
        /// <summary>
        /// Starts as Guid.Empty; MullLineItemList.GetLineItemID matches on this value, so an unset
        /// ID only matches a mapping whose MullID is also empty, and otherwise falls through to the
        /// list's default line item.
        /// </summary>
        private Guid m_gMullID = System.Guid.Empty;
        private int m_iMullNumber = 0;
        private double m_dHeight = 0;
        private double m_dWidth = 0;
        /// <summary>
        /// Name and current answer ID have no initializer and start as null, unlike the numeric
        /// fields, which start at zero.
        /// </summary>
        private string m_sName;
        private string m_sCurrentAnswerID;

        #endregion

        #region Public Instance Properites

        public Guid ID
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

        public int Number
        {
            get
            {
                return m_iMullNumber;
            }
            set
            {
                m_iMullNumber = value;
            }
        }

        public int TopWindowNumber
        {
            get
            {
                return m_iTopWindowNumber;
            }
            set
            {
                m_iTopWindowNumber = value;
            }
        }

        public int BottomWindowNumber
        {
            get
            {
                return m_iBottomWindowNumber;
            }
            set
            {
                m_iBottomWindowNumber = value;
            }
        }

        public int LeftWindowNumber
        {
            get
            {
                return m_iLeftWindowNumber;
            }
            set
            {
                m_iLeftWindowNumber = value;
            }
        }

        public int RightWindowNumber
        {
            get
            {
                return m_iRightWindowNumber;
            }
            set
            {
                m_iRightWindowNumber = value;
            }
        }

        public int WindowSetNumber
        {
            get
            {
                return m_iWindowSetNumber;
            }
            set
            {
                m_iWindowSetNumber = value;
            }
        }

        public int WindowSetID
        {
            get
            {
                return m_iWindowSetID;
            }
            set
            {
                m_iWindowSetID = value;
            }
        }

        public int Type
        {
            get
            {
                return m_iType;
            }
            set
            {
                m_iType = value;
            }
        }

        public int Orientation
        {
            get
            {
                return m_iOrientation;
            }
            set
            {
                m_iOrientation = value;
            }
        }

        public double Value
        {
            get
            {
                return m_dValue;
            }
            set
            {
                m_dValue = value;
            }
        }

        public double Height
        {
            get
            {
                return m_dHeight;
            }
            set
            {
                m_dHeight = value;
            }
        }

        public double Width
        {
            get
            {
                return m_dWidth;
            }
            set
            {
                m_dWidth = value;
            }
        }

        public string Name
        {
            get
            {
                return m_sName;
            }
            set
            {
                m_sName = value;
            }
        }

        public string CurrentAnswerID
        {
            get
            {
                return m_sCurrentAnswerID;
            }
            set
            {
                m_sCurrentAnswerID = value;
            }
        }

        /// <summary>
        /// SelectedMullOption and VisualIndicator are auto-properties with no initializer, so both
        /// read null until set.
        /// </summary>
        public string SelectedMullOption { get; set; }

        // Visual Indicator
        public string VisualIndicator { get; set; }

        /// <summary>
        /// Stores the PPDB information that contains the attribute
        /// </summary>
        public WeltaRia.WebCommon.BrandedParadigmPlusDatabaseInfo NeededBrandedPPDBInfo { get; set; }

        #endregion
    }
}
